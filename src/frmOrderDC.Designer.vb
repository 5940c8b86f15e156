<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrderDC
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
        Dim EmptyBorder1 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOrderDC))
        Dim EmptyBorder2 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim EmptyBorder3 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim EmptyBorder4 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Me.panTradeHist = New System.Windows.Forms.Panel()
        Me.lblTotSell = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblNetPos = New System.Windows.Forms.Label()
        Me.lblSellAvg = New System.Windows.Forms.Label()
        Me.lblBuyAvg = New System.Windows.Forms.Label()
        Me.lblTotBuy = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.sqLTQty = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblSeriesName = New System.Windows.Forms.Label()
        Me.sqLTTrend = New System.Windows.Forms.Label()
        Me.sqLTPDiff = New System.Windows.Forms.Label()
        Me.sqSPTrend = New System.Windows.Forms.Label()
        Me.sqBPTrend = New System.Windows.Forms.Label()
        Me.sqSellQty = New System.Windows.Forms.Label()
        Me.sqSPDiff = New System.Windows.Forms.Label()
        Me.sqBuyQty = New System.Windows.Forms.Label()
        Me.sqBPDiff = New System.Windows.Forms.Label()
        Me.sqLTPrice = New System.Windows.Forms.Label()
        Me.sqBuyPrice = New System.Windows.Forms.Label()
        Me.sqSellPrice = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbTranType = New System.Windows.Forms.ComboBox()
        Me.ipClientCode = New FarPoint.Win.Input.FpText()
        Me.lblReplyText = New System.Windows.Forms.Label()
        Me.lblReplyImage = New System.Windows.Forms.Label()
        Me.chkAlertSetting = New System.Windows.Forms.CheckBox()
        Me.cmbOrdType = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnLimit = New System.Windows.Forms.Button()
        Me.ipNoDays = New FarPoint.Win.Input.FpInteger()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbRetention = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbClientCode = New System.Windows.Forms.ComboBox()
        Me.cmbClientType = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ipOrdPrice = New FarPoint.Win.Input.FpCurrency()
        Me.ipOrdQty = New FarPoint.Win.Input.FpInteger()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbAssetCode = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TLP = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblFCCode = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.panTradeHist.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TLP.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'panTradeHist
        '
        Me.panTradeHist.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.panTradeHist.Controls.Add(Me.lblTotSell)
        Me.panTradeHist.Controls.Add(Me.Label15)
        Me.panTradeHist.Controls.Add(Me.lblNetPos)
        Me.panTradeHist.Controls.Add(Me.lblSellAvg)
        Me.panTradeHist.Controls.Add(Me.lblBuyAvg)
        Me.panTradeHist.Controls.Add(Me.lblTotBuy)
        Me.panTradeHist.Controls.Add(Me.Label19)
        Me.panTradeHist.Controls.Add(Me.Label18)
        Me.panTradeHist.Controls.Add(Me.Label16)
        Me.panTradeHist.Controls.Add(Me.Label14)
        Me.panTradeHist.Location = New System.Drawing.Point(448, 25)
        Me.panTradeHist.Name = "panTradeHist"
        Me.panTradeHist.Size = New System.Drawing.Size(318, 71)
        Me.panTradeHist.TabIndex = 39
        '
        'lblTotSell
        '
        Me.lblTotSell.BackColor = System.Drawing.Color.Transparent
        Me.lblTotSell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTotSell.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotSell.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblTotSell.Location = New System.Drawing.Point(42, 43)
        Me.lblTotSell.Name = "lblTotSell"
        Me.lblTotSell.Size = New System.Drawing.Size(54, 21)
        Me.lblTotSell.TabIndex = 44
        Me.lblTotSell.Text = "0"
        Me.lblTotSell.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(10, 44)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(38, 18)
        Me.Label15.TabIndex = 34
        Me.Label15.Text = "Sell"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNetPos
        '
        Me.lblNetPos.BackColor = System.Drawing.Color.Transparent
        Me.lblNetPos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNetPos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNetPos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblNetPos.Location = New System.Drawing.Point(222, 17)
        Me.lblNetPos.Name = "lblNetPos"
        Me.lblNetPos.Size = New System.Drawing.Size(87, 47)
        Me.lblNetPos.TabIndex = 47
        Me.lblNetPos.Text = "NIL"
        Me.lblNetPos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSellAvg
        '
        Me.lblSellAvg.BackColor = System.Drawing.Color.Transparent
        Me.lblSellAvg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSellAvg.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSellAvg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSellAvg.Location = New System.Drawing.Point(102, 43)
        Me.lblSellAvg.Name = "lblSellAvg"
        Me.lblSellAvg.Size = New System.Drawing.Size(113, 21)
        Me.lblSellAvg.TabIndex = 46
        Me.lblSellAvg.Text = "0.0000"
        Me.lblSellAvg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBuyAvg
        '
        Me.lblBuyAvg.BackColor = System.Drawing.Color.Transparent
        Me.lblBuyAvg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBuyAvg.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBuyAvg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblBuyAvg.Location = New System.Drawing.Point(102, 17)
        Me.lblBuyAvg.Name = "lblBuyAvg"
        Me.lblBuyAvg.Size = New System.Drawing.Size(113, 21)
        Me.lblBuyAvg.TabIndex = 45
        Me.lblBuyAvg.Text = "0.0000"
        Me.lblBuyAvg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotBuy
        '
        Me.lblTotBuy.BackColor = System.Drawing.Color.Transparent
        Me.lblTotBuy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTotBuy.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotBuy.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblTotBuy.Location = New System.Drawing.Point(42, 17)
        Me.lblTotBuy.Name = "lblTotBuy"
        Me.lblTotBuy.Size = New System.Drawing.Size(54, 21)
        Me.lblTotBuy.TabIndex = 43
        Me.lblTotBuy.Text = "0"
        Me.lblTotBuy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(222, 1)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(87, 13)
        Me.Label19.TabIndex = 41
        Me.Label19.Text = "Net Position"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(132, 1)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(63, 13)
        Me.Label18.TabIndex = 36
        Me.Label18.Text = "Avg. Rate"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(47, 1)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 13)
        Me.Label16.TabIndex = 35
        Me.Label16.Text = "Position"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(10, 18)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(38, 20)
        Me.Label14.TabIndex = 33
        Me.Label14.Text = "Buy"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Panel3.Controls.Add(Me.sqLTQty)
        Me.Panel3.Controls.Add(Me.Panel1)
        Me.Panel3.Controls.Add(Me.sqLTTrend)
        Me.Panel3.Controls.Add(Me.sqLTPDiff)
        Me.Panel3.Controls.Add(Me.sqSPTrend)
        Me.Panel3.Controls.Add(Me.sqBPTrend)
        Me.Panel3.Controls.Add(Me.sqSellQty)
        Me.Panel3.Controls.Add(Me.sqSPDiff)
        Me.Panel3.Controls.Add(Me.sqBuyQty)
        Me.Panel3.Controls.Add(Me.sqBPDiff)
        Me.Panel3.Controls.Add(Me.sqLTPrice)
        Me.Panel3.Controls.Add(Me.sqBuyPrice)
        Me.Panel3.Controls.Add(Me.sqSellPrice)
        Me.Panel3.Location = New System.Drawing.Point(0, 25)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(441, 71)
        Me.Panel3.TabIndex = 41
        '
        'sqLTQty
        '
        Me.sqLTQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sqLTQty.ForeColor = System.Drawing.Color.MediumBlue
        Me.sqLTQty.Location = New System.Drawing.Point(104, 48)
        Me.sqLTQty.Name = "sqLTQty"
        Me.sqLTQty.Size = New System.Drawing.Size(47, 16)
        Me.sqLTQty.TabIndex = 16
        Me.sqLTQty.Text = "0"
        Me.sqLTQty.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.sqLTQty.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Panel1.Controls.Add(Me.lblSeriesName)
        Me.Panel1.Location = New System.Drawing.Point(444, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(255, 23)
        Me.Panel1.TabIndex = 15
        Me.Panel1.Visible = False
        '
        'lblSeriesName
        '
        Me.lblSeriesName.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSeriesName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblSeriesName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSeriesName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSeriesName.Location = New System.Drawing.Point(0, 0)
        Me.lblSeriesName.Name = "lblSeriesName"
        Me.lblSeriesName.Size = New System.Drawing.Size(380, 23)
        Me.lblSeriesName.TabIndex = 1
        Me.lblSeriesName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sqLTTrend
        '
        Me.sqLTTrend.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.sqLTTrend.Location = New System.Drawing.Point(180, 2)
        Me.sqLTTrend.Name = "sqLTTrend"
        Me.sqLTTrend.Size = New System.Drawing.Size(30, 42)
        Me.sqLTTrend.TabIndex = 10
        '
        'sqLTPDiff
        '
        Me.sqLTPDiff.ForeColor = System.Drawing.Color.Black
        Me.sqLTPDiff.Location = New System.Drawing.Point(223, 27)
        Me.sqLTPDiff.Name = "sqLTPDiff"
        Me.sqLTPDiff.Size = New System.Drawing.Size(47, 16)
        Me.sqLTPDiff.TabIndex = 9
        Me.sqLTPDiff.Text = "0.0000"
        Me.sqLTPDiff.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sqSPTrend
        '
        Me.sqSPTrend.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.sqSPTrend.Location = New System.Drawing.Point(408, 1)
        Me.sqSPTrend.Name = "sqSPTrend"
        Me.sqSPTrend.Size = New System.Drawing.Size(30, 22)
        Me.sqSPTrend.TabIndex = 8
        '
        'sqBPTrend
        '
        Me.sqBPTrend.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.sqBPTrend.Location = New System.Drawing.Point(3, 1)
        Me.sqBPTrend.Name = "sqBPTrend"
        Me.sqBPTrend.Size = New System.Drawing.Size(30, 22)
        Me.sqBPTrend.TabIndex = 7
        '
        'sqSellQty
        '
        Me.sqSellQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sqSellQty.ForeColor = System.Drawing.Color.Crimson
        Me.sqSellQty.Location = New System.Drawing.Point(388, 48)
        Me.sqSellQty.Name = "sqSellQty"
        Me.sqSellQty.Size = New System.Drawing.Size(47, 16)
        Me.sqSellQty.TabIndex = 6
        Me.sqSellQty.Text = "0"
        Me.sqSellQty.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sqSPDiff
        '
        Me.sqSPDiff.ForeColor = System.Drawing.Color.Crimson
        Me.sqSPDiff.Location = New System.Drawing.Point(367, 27)
        Me.sqSPDiff.Name = "sqSPDiff"
        Me.sqSPDiff.Size = New System.Drawing.Size(68, 16)
        Me.sqSPDiff.TabIndex = 5
        Me.sqSPDiff.Text = "0.0000"
        Me.sqSPDiff.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sqBuyQty
        '
        Me.sqBuyQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sqBuyQty.ForeColor = System.Drawing.Color.MediumBlue
        Me.sqBuyQty.Location = New System.Drawing.Point(6, 48)
        Me.sqBuyQty.Name = "sqBuyQty"
        Me.sqBuyQty.Size = New System.Drawing.Size(47, 16)
        Me.sqBuyQty.TabIndex = 4
        Me.sqBuyQty.Text = "0"
        Me.sqBuyQty.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sqBPDiff
        '
        Me.sqBPDiff.ForeColor = System.Drawing.Color.MediumBlue
        Me.sqBPDiff.Location = New System.Drawing.Point(6, 27)
        Me.sqBPDiff.Name = "sqBPDiff"
        Me.sqBPDiff.Size = New System.Drawing.Size(78, 16)
        Me.sqBPDiff.TabIndex = 3
        Me.sqBPDiff.Text = "0.0000"
        Me.sqBPDiff.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sqLTPrice
        '
        Me.sqLTPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sqLTPrice.ForeColor = System.Drawing.Color.Black
        Me.sqLTPrice.Location = New System.Drawing.Point(156, 44)
        Me.sqLTPrice.Name = "sqLTPrice"
        Me.sqLTPrice.Size = New System.Drawing.Size(121, 25)
        Me.sqLTPrice.TabIndex = 2
        Me.sqLTPrice.Text = "0.00/0"
        Me.sqLTPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sqBuyPrice
        '
        Me.sqBuyPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sqBuyPrice.ForeColor = System.Drawing.Color.MediumBlue
        Me.sqBuyPrice.Location = New System.Drawing.Point(29, 2)
        Me.sqBuyPrice.Name = "sqBuyPrice"
        Me.sqBuyPrice.Size = New System.Drawing.Size(122, 25)
        Me.sqBuyPrice.TabIndex = 1
        Me.sqBuyPrice.Text = "0.0000"
        Me.sqBuyPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sqSellPrice
        '
        Me.sqSellPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sqSellPrice.ForeColor = System.Drawing.Color.Crimson
        Me.sqSellPrice.Location = New System.Drawing.Point(279, 2)
        Me.sqSellPrice.Name = "sqSellPrice"
        Me.sqSellPrice.Size = New System.Drawing.Size(131, 25)
        Me.sqSellPrice.TabIndex = 0
        Me.sqSellPrice.Text = "0.0000"
        Me.sqSellPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Crimson
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label3.Location = New System.Drawing.Point(448, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(318, 22)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "Net Position"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Crimson
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(442, 22)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Snap Quote"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label2.Location = New System.Drawing.Point(430, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 67
        Me.Label2.Text = "Order Type"
        '
        'cmbTranType
        '
        Me.cmbTranType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTranType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTranType.FormattingEnabled = True
        Me.cmbTranType.Items.AddRange(New Object() {"Limit"})
        Me.cmbTranType.Location = New System.Drawing.Point(430, 54)
        Me.cmbTranType.Name = "cmbTranType"
        Me.cmbTranType.Size = New System.Drawing.Size(89, 21)
        Me.cmbTranType.TabIndex = 68
        '
        'ipClientCode
        '
        Me.ipClientCode.AllowClipboardKeys = True
        Me.ipClientCode.AllowNull = True
        Me.ipClientCode.AutoCase = FarPoint.Win.Input.AutoCase.UpperCase
        Me.ipClientCode.AutoHeight = False
        Me.ipClientCode.Border = EmptyBorder1
        Me.ipClientCode.ButtonMarginColor = System.Drawing.SystemColors.Control
        Me.ipClientCode.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.NearestCharacterBoundary
        Me.ipClientCode.Enabled = False
        Me.ipClientCode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipClientCode.Location = New System.Drawing.Point(53, 54)
        Me.ipClientCode.MarginLeft = 2
        Me.ipClientCode.MarginTop = 3
        Me.ipClientCode.MaxLength = 25
        Me.ipClientCode.Name = "ipClientCode"
        Me.ipClientCode.Size = New System.Drawing.Size(223, 21)
        Me.ipClientCode.TabIndex = 62
        Me.ipClientCode.Text = ""
        '
        'lblReplyText
        '
        Me.lblReplyText.BackColor = System.Drawing.Color.Ivory
        Me.lblReplyText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblReplyText.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReplyText.ForeColor = System.Drawing.Color.Blue
        Me.lblReplyText.Location = New System.Drawing.Point(25, 81)
        Me.lblReplyText.Name = "lblReplyText"
        Me.lblReplyText.Size = New System.Drawing.Size(758, 19)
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
        Me.chkAlertSetting.Location = New System.Drawing.Point(619, 52)
        Me.chkAlertSetting.Name = "chkAlertSetting"
        Me.chkAlertSetting.Size = New System.Drawing.Size(106, 21)
        Me.chkAlertSetting.TabIndex = 73
        Me.chkAlertSetting.Text = "Alert Settings"
        Me.chkAlertSetting.UseVisualStyleBackColor = True
        Me.chkAlertSetting.Visible = False
        '
        'cmbOrdType
        '
        Me.cmbOrdType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrdType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrdType.FormattingEnabled = True
        Me.cmbOrdType.Items.AddRange(New Object() {"Buy", "Sell"})
        Me.cmbOrdType.Location = New System.Drawing.Point(535, 54)
        Me.cmbOrdType.Name = "cmbOrdType"
        Me.cmbOrdType.Size = New System.Drawing.Size(61, 21)
        Me.cmbOrdType.TabIndex = 70
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label17.Location = New System.Drawing.Point(535, 38)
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
        Me.Panel2.Location = New System.Drawing.Point(604, 7)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(179, 36)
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
        Me.ipNoDays.Border = EmptyBorder2
        Me.ipNoDays.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipNoDays.ButtonWidth = 15
        Me.ipNoDays.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.NearestCharacterBoundary
        Me.ipNoDays.Enabled = False
        Me.ipNoDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipNoDays.Location = New System.Drawing.Point(363, 54)
        Me.ipNoDays.MarginRight = 2
        Me.ipNoDays.MarginTop = 3
        Me.ipNoDays.MaxValue = CType(999, Long)
        Me.ipNoDays.MinValue = CType(1, Long)
        Me.ipNoDays.Name = "ipNoDays"
        Me.ipNoDays.Size = New System.Drawing.Size(60, 20)
        Me.ipNoDays.TabIndex = 66
        Me.ipNoDays.Text = "1"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label12.Location = New System.Drawing.Point(363, 38)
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
        Me.cmbRetention.Items.AddRange(New Object() {"GFD"})
        Me.cmbRetention.Location = New System.Drawing.Point(283, 54)
        Me.cmbRetention.Name = "cmbRetention"
        Me.cmbRetention.Size = New System.Drawing.Size(75, 23)
        Me.cmbRetention.TabIndex = 64
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label11.Location = New System.Drawing.Point(283, 38)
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
        'cmbClientCode
        '
        Me.cmbClientCode.Enabled = False
        Me.cmbClientCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientCode.FormattingEnabled = True
        Me.cmbClientCode.Location = New System.Drawing.Point(53, 54)
        Me.cmbClientCode.Name = "cmbClientCode"
        Me.cmbClientCode.Size = New System.Drawing.Size(223, 21)
        Me.cmbClientCode.Sorted = True
        Me.cmbClientCode.TabIndex = 61
        Me.cmbClientCode.Visible = False
        '
        'cmbClientType
        '
        Me.cmbClientType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClientType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientType.FormattingEnabled = True
        Me.cmbClientType.Items.AddRange(New Object() {"O", "N"})
        Me.cmbClientType.Location = New System.Drawing.Point(5, 54)
        Me.cmbClientType.Name = "cmbClientType"
        Me.cmbClientType.Size = New System.Drawing.Size(40, 21)
        Me.cmbClientType.TabIndex = 59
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
        Me.Label8.Location = New System.Drawing.Point(486, 0)
        Me.Label8.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 13)
        Me.Label8.TabIndex = 57
        Me.Label8.Text = "Price"
        '
        'ipOrdPrice
        '
        Me.ipOrdPrice.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Center
        Me.ipOrdPrice.AllowClipboardKeys = True
        Me.ipOrdPrice.AutoHeight = False
        Me.ipOrdPrice.Border = EmptyBorder3
        Me.ipOrdPrice.ButtonMarginColor = System.Drawing.SystemColors.Control
        Me.ipOrdPrice.CurrencySymbol = "$ "
        Me.ipOrdPrice.DecimalPlaces = 4
        Me.ipOrdPrice.DecimalSeparator = "."
        Me.ipOrdPrice.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.NearestCharacterBoundary
        Me.ipOrdPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdPrice.Location = New System.Drawing.Point(486, 15)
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
        Me.ipOrdQty.Border = EmptyBorder4
        Me.ipOrdQty.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipOrdQty.ButtonWidth = 15
        Me.ipOrdQty.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.NearestCharacterBoundary
        Me.ipOrdQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdQty.Location = New System.Drawing.Point(419, 15)
        Me.ipOrdQty.MarginRight = 2
        Me.ipOrdQty.MarginTop = 3
        Me.ipOrdQty.MaxValue = CType(99999, Long)
        Me.ipOrdQty.MinValue = CType(0, Long)
        Me.ipOrdQty.Name = "ipOrdQty"
        Me.ipOrdQty.Size = New System.Drawing.Size(61, 20)
        Me.ipOrdQty.TabIndex = 56
        Me.ipOrdQty.Text = "0"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label7.Location = New System.Drawing.Point(419, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 200
        Me.Label7.Text = "Quantity"
        '
        'cmbAssetCode
        '
        Me.cmbAssetCode.Enabled = False
        Me.cmbAssetCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbAssetCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAssetCode.FormattingEnabled = True
        Me.cmbAssetCode.Location = New System.Drawing.Point(7, 15)
        Me.cmbAssetCode.Name = "cmbAssetCode"
        Me.cmbAssetCode.Size = New System.Drawing.Size(200, 21)
        Me.cmbAssetCode.Sorted = True
        Me.cmbAssetCode.TabIndex = 51
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label4.Location = New System.Drawing.Point(7, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(131, 13)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "Delivery Contract"
        '
        'TLP
        '
        Me.TLP.ColumnCount = 1
        Me.TLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP.Controls.Add(Me.Panel4, 0, 0)
        Me.TLP.Controls.Add(Me.Panel5, 0, 1)
        Me.TLP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP.Location = New System.Drawing.Point(0, 0)
        Me.TLP.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP.Name = "TLP"
        Me.TLP.RowCount = 2
        Me.TLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 114.0!))
        Me.TLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 114.0!))
        Me.TLP.Size = New System.Drawing.Size(794, 228)
        Me.TLP.TabIndex = 49
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Panel4.Controls.Add(Me.panTradeHist)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Controls.Add(Me.Panel3)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(788, 108)
        Me.Panel4.TabIndex = 0
        Me.Panel4.Visible = False
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.Label10)
        Me.Panel5.Controls.Add(Me.Label2)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.cmbTranType)
        Me.Panel5.Controls.Add(Me.lblReplyText)
        Me.Panel5.Controls.Add(Me.lblReplyImage)
        Me.Panel5.Controls.Add(Me.chkAlertSetting)
        Me.Panel5.Controls.Add(Me.cmbOrdType)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Controls.Add(Me.Label17)
        Me.Panel5.Controls.Add(Me.ipOrdQty)
        Me.Panel5.Controls.Add(Me.Panel2)
        Me.Panel5.Controls.Add(Me.ipOrdPrice)
        Me.Panel5.Controls.Add(Me.Label8)
        Me.Panel5.Controls.Add(Me.Label9)
        Me.Panel5.Controls.Add(Me.cmbClientType)
        Me.Panel5.Controls.Add(Me.ipNoDays)
        Me.Panel5.Controls.Add(Me.Label12)
        Me.Panel5.Controls.Add(Me.cmbRetention)
        Me.Panel5.Controls.Add(Me.Label11)
        Me.Panel5.Controls.Add(Me.ipClientCode)
        Me.Panel5.Controls.Add(Me.cmbClientCode)
        Me.Panel5.Controls.Add(Me.cmbAssetCode)
        Me.Panel5.Controls.Add(Me.lblFCCode)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(3, 117)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(788, 108)
        Me.Panel5.TabIndex = 1
        '
        'lblFCCode
        '
        Me.lblFCCode.BackColor = System.Drawing.Color.White
        Me.lblFCCode.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFCCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblFCCode.Location = New System.Drawing.Point(213, 15)
        Me.lblFCCode.Name = "lblFCCode"
        Me.lblFCCode.Size = New System.Drawing.Size(200, 21)
        Me.lblFCCode.TabIndex = 204
        Me.lblFCCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label6.Location = New System.Drawing.Point(213, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(150, 13)
        Me.Label6.TabIndex = 203
        Me.Label6.Text = "Future Contract"
        '
        'frmOrderDC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.MediumBlue
        Me.ClientSize = New System.Drawing.Size(794, 228)
        Me.Controls.Add(Me.TLP)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmOrderDC"
        Me.Opacity = 0.9R
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Order Entry (DC)"
        Me.panTradeHist.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TLP.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panTradeHist As System.Windows.Forms.Panel
    Friend WithEvents lblNetPos As System.Windows.Forms.Label
    Friend WithEvents lblSellAvg As System.Windows.Forms.Label
    Friend WithEvents lblBuyAvg As System.Windows.Forms.Label
    Friend WithEvents lblTotSell As System.Windows.Forms.Label
    Friend WithEvents lblTotBuy As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbTranType As System.Windows.Forms.ComboBox
    Friend WithEvents ipClientCode As FarPoint.Win.Input.FpText
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents chkAlertSetting As System.Windows.Forms.CheckBox
    Friend WithEvents cmbOrdType As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnLimit As System.Windows.Forms.Button
    Friend WithEvents ipNoDays As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbRetention As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbClientCode As System.Windows.Forms.ComboBox
    Friend WithEvents cmbClientType As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ipOrdPrice As FarPoint.Win.Input.FpCurrency
    Friend WithEvents ipOrdQty As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbAssetCode As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblSeriesName As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents sqSellPrice As System.Windows.Forms.Label
    Friend WithEvents sqBuyPrice As System.Windows.Forms.Label
    Friend WithEvents sqLTPrice As System.Windows.Forms.Label
    Friend WithEvents sqBuyQty As System.Windows.Forms.Label
    Friend WithEvents sqBPDiff As System.Windows.Forms.Label
    Friend WithEvents sqSellQty As System.Windows.Forms.Label
    Friend WithEvents sqSPDiff As System.Windows.Forms.Label
    Friend WithEvents sqBPTrend As System.Windows.Forms.Label
    Friend WithEvents sqSPTrend As System.Windows.Forms.Label
    Friend WithEvents sqLTPDiff As System.Windows.Forms.Label
    Friend WithEvents sqLTTrend As System.Windows.Forms.Label
    Friend WithEvents TLP As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents sqLTQty As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblFCCode As System.Windows.Forms.Label
End Class
