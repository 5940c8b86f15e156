<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWMConfig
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblExpDet = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMWName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.udFrozenCl = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.udZoomFactor = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblHDFG = New System.Windows.Forms.Label()
        Me.btnHFG = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblHBG = New System.Windows.Forms.Label()
        Me.btnHBG = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblForeColor = New System.Windows.Forms.Label()
        Me.btnFG = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblBackColor = New System.Windows.Forms.Label()
        Me.btnBG = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblERowFG = New System.Windows.Forms.Label()
        Me.btnERFG = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblERBG = New System.Windows.Forms.Label()
        Me.btnERBG = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblSRowFG = New System.Windows.Forms.Label()
        Me.btnSRFG = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblSRowBG = New System.Windows.Forms.Label()
        Me.btnSRBG = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblFont = New System.Windows.Forms.Label()
        Me.btnFont = New System.Windows.Forms.Button()
        Me.ChkSetDef = New System.Windows.Forms.CheckBox()
        Me.ChkBlnkLine = New System.Windows.Forms.CheckBox()
        Me.ChkTouchLine = New System.Windows.Forms.CheckBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnConfirm = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SeriesGrid = New FarPoint.Win.Spread.FpSpread()
        Me.SeriesGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.NewSeriesGrid = New FarPoint.Win.Spread.FpSpread()
        Me.NewSeriesGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.ColorGrid = New FarPoint.Win.Spread.FpSpread()
        Me.ColorGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.ExpGrid = New FarPoint.Win.Spread.FpSpread()
        Me.ExpGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.NewExpGrid = New FarPoint.Win.Spread.FpSpread()
        Me.NewExpGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.udFrozenCl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udZoomFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SeriesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewSeriesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExpGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewExpGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SeriesGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewSeriesGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExpGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewExpGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 44.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(640, 420)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel2.Controls.Add(Me.lblExpDet)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Name = "Panel2"
        Me.Panel2.TabIndex = 1
        '
        'lblExpDet
        '
        Me.lblExpDet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblExpDet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpDet.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblExpDet.Name = "lblExpDet"
        Me.lblExpDet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Name = "Panel1"
        Me.Panel1.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SeriesGrid)
        Me.TabPage2.Controls.Add(Me.NewSeriesGrid)
        Me.TabPage2.Controls.Add(Me.ChkTouchLine)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Contracts"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.ColorGrid)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Color"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.ExpGrid)
        Me.TabPage4.Controls.Add(Me.NewExpGrid)
        Me.TabPage4.Controls.Add(Me.Panel5)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Column"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Controls.Add(Me.txtMWName)
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.udFrozenCl)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.udZoomFactor)
        Me.Panel4.Controls.Add(Me.Label14)
        Me.Panel4.Controls.Add(Me.lblHDFG)
        Me.Panel4.Controls.Add(Me.btnHFG)
        Me.Panel4.Controls.Add(Me.Label12)
        Me.Panel4.Controls.Add(Me.lblHBG)
        Me.Panel4.Controls.Add(Me.btnHBG)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Controls.Add(Me.lblForeColor)
        Me.Panel4.Controls.Add(Me.btnFG)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Controls.Add(Me.lblBackColor)
        Me.Panel4.Controls.Add(Me.btnBG)
        Me.Panel4.Controls.Add(Me.Label6)
        Me.Panel4.Controls.Add(Me.lblERowFG)
        Me.Panel4.Controls.Add(Me.btnERFG)
        Me.Panel4.Controls.Add(Me.Label13)
        Me.Panel4.Controls.Add(Me.lblERBG)
        Me.Panel4.Controls.Add(Me.btnERBG)
        Me.Panel4.Controls.Add(Me.Label9)
        Me.Panel4.Controls.Add(Me.lblSRowFG)
        Me.Panel4.Controls.Add(Me.btnSRFG)
        Me.Panel4.Controls.Add(Me.Label8)
        Me.Panel4.Controls.Add(Me.lblSRowBG)
        Me.Panel4.Controls.Add(Me.btnSRBG)
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Controls.Add(Me.lblFont)
        Me.Panel4.Controls.Add(Me.btnFont)
        Me.Panel4.Controls.Add(Me.ChkSetDef)
        Me.Panel4.Controls.Add(Me.ChkBlnkLine)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Name = "Panel4"
        Me.Panel4.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(130, 20)
        Me.Label1.Text = "Market Watch Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMWName
        '
        Me.txtMWName.Location = New System.Drawing.Point(150, 12)
        Me.txtMWName.MaxLength = 40
        Me.txtMWName.Name = "txtMWName"
        Me.txtMWName.Size = New System.Drawing.Size(200, 20)
        Me.txtMWName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(130, 20)
        Me.Label2.Text = "Frozen Columns"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udFrozenCl
        '
        Me.udFrozenCl.Location = New System.Drawing.Point(150, 40)
        Me.udFrozenCl.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.udFrozenCl.Name = "udFrozenCl"
        Me.udFrozenCl.Size = New System.Drawing.Size(60, 20)
        Me.udFrozenCl.TabIndex = 2
        Me.udFrozenCl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(130, 20)
        Me.Label3.Text = "Zoom Level"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udZoomFactor
        '
        Me.udZoomFactor.DecimalPlaces = 1
        Me.udZoomFactor.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.udZoomFactor.Location = New System.Drawing.Point(150, 66)
        Me.udZoomFactor.Maximum = New Decimal(New Integer() {40, 0, 0, 65536})
        Me.udZoomFactor.Minimum = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.udZoomFactor.Name = "udZoomFactor"
        Me.udZoomFactor.Size = New System.Drawing.Size(60, 20)
        Me.udZoomFactor.TabIndex = 3
        Me.udZoomFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udZoomFactor.Value = New Decimal(New Integer() {10, 0, 0, 65536})
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(12, 96)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(130, 20)
        Me.Label14.Text = "Header Foreground"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHDFG
        '
        Me.lblHDFG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHDFG.Location = New System.Drawing.Point(150, 96)
        Me.lblHDFG.Name = "lblHDFG"
        Me.lblHDFG.Size = New System.Drawing.Size(40, 20)
        '
        'btnHFG
        '
        Me.btnHFG.Location = New System.Drawing.Point(194, 96)
        Me.btnHFG.Name = "btnHFG"
        Me.btnHFG.Size = New System.Drawing.Size(26, 20)
        Me.btnHFG.TabIndex = 4
        Me.btnHFG.Text = "..."
        Me.btnHFG.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(320, 96)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(130, 20)
        Me.Label12.Text = "Header Background"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHBG
        '
        Me.lblHBG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHBG.Location = New System.Drawing.Point(458, 96)
        Me.lblHBG.Name = "lblHBG"
        Me.lblHBG.Size = New System.Drawing.Size(40, 20)
        '
        'btnHBG
        '
        Me.btnHBG.Location = New System.Drawing.Point(502, 96)
        Me.btnHBG.Name = "btnHBG"
        Me.btnHBG.Size = New System.Drawing.Size(26, 20)
        Me.btnHBG.TabIndex = 5
        Me.btnHBG.Text = "..."
        Me.btnHBG.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 124)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(130, 20)
        Me.Label4.Text = "Odd Rows Foreground"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblForeColor
        '
        Me.lblForeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblForeColor.Location = New System.Drawing.Point(150, 124)
        Me.lblForeColor.Name = "lblForeColor"
        Me.lblForeColor.Size = New System.Drawing.Size(40, 20)
        '
        'btnFG
        '
        Me.btnFG.Location = New System.Drawing.Point(194, 124)
        Me.btnFG.Name = "btnFG"
        Me.btnFG.Size = New System.Drawing.Size(26, 20)
        Me.btnFG.TabIndex = 6
        Me.btnFG.Text = "..."
        Me.btnFG.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(320, 124)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(130, 20)
        Me.Label5.Text = "Odd Rows Background"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBackColor
        '
        Me.lblBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBackColor.Location = New System.Drawing.Point(458, 124)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(40, 20)
        '
        'btnBG
        '
        Me.btnBG.Location = New System.Drawing.Point(502, 124)
        Me.btnBG.Name = "btnBG"
        Me.btnBG.Size = New System.Drawing.Size(26, 20)
        Me.btnBG.TabIndex = 7
        Me.btnBG.Text = "..."
        Me.btnBG.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 152)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(130, 20)
        Me.Label6.Text = "Even Rows Foreground"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblERowFG
        '
        Me.lblERowFG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblERowFG.Location = New System.Drawing.Point(150, 152)
        Me.lblERowFG.Name = "lblERowFG"
        Me.lblERowFG.Size = New System.Drawing.Size(40, 20)
        '
        'btnERFG
        '
        Me.btnERFG.Location = New System.Drawing.Point(194, 152)
        Me.btnERFG.Name = "btnERFG"
        Me.btnERFG.Size = New System.Drawing.Size(26, 20)
        Me.btnERFG.TabIndex = 8
        Me.btnERFG.Text = "..."
        Me.btnERFG.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(320, 152)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(130, 20)
        Me.Label13.Text = "Even Rows Background"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblERBG
        '
        Me.lblERBG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblERBG.Location = New System.Drawing.Point(458, 152)
        Me.lblERBG.Name = "lblERBG"
        Me.lblERBG.Size = New System.Drawing.Size(40, 20)
        '
        'btnERBG
        '
        Me.btnERBG.Location = New System.Drawing.Point(502, 152)
        Me.btnERBG.Name = "btnERBG"
        Me.btnERBG.Size = New System.Drawing.Size(26, 20)
        Me.btnERBG.TabIndex = 9
        Me.btnERBG.Text = "..."
        Me.btnERBG.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 180)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(130, 20)
        Me.Label9.Text = "Selected Row F/G"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSRowFG
        '
        Me.lblSRowFG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSRowFG.Location = New System.Drawing.Point(150, 180)
        Me.lblSRowFG.Name = "lblSRowFG"
        Me.lblSRowFG.Size = New System.Drawing.Size(40, 20)
        '
        'btnSRFG
        '
        Me.btnSRFG.Location = New System.Drawing.Point(194, 180)
        Me.btnSRFG.Name = "btnSRFG"
        Me.btnSRFG.Size = New System.Drawing.Size(26, 20)
        Me.btnSRFG.TabIndex = 10
        Me.btnSRFG.Text = "..."
        Me.btnSRFG.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(320, 180)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(130, 20)
        Me.Label8.Text = "Selected Row B/G"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSRowBG
        '
        Me.lblSRowBG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSRowBG.Location = New System.Drawing.Point(458, 180)
        Me.lblSRowBG.Name = "lblSRowBG"
        Me.lblSRowBG.Size = New System.Drawing.Size(40, 20)
        '
        'btnSRBG
        '
        Me.btnSRBG.Location = New System.Drawing.Point(502, 180)
        Me.btnSRBG.Name = "btnSRBG"
        Me.btnSRBG.Size = New System.Drawing.Size(26, 20)
        Me.btnSRBG.TabIndex = 11
        Me.btnSRBG.Text = "..."
        Me.btnSRBG.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 208)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(130, 20)
        Me.Label7.Text = "Font"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFont
        '
        Me.lblFont.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFont.Location = New System.Drawing.Point(150, 208)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(200, 20)
        Me.lblFont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFont
        '
        Me.btnFont.Location = New System.Drawing.Point(354, 208)
        Me.btnFont.Name = "btnFont"
        Me.btnFont.Size = New System.Drawing.Size(26, 20)
        Me.btnFont.TabIndex = 12
        Me.btnFont.Text = "..."
        Me.btnFont.UseVisualStyleBackColor = True
        '
        'ChkSetDef
        '
        Me.ChkSetDef.Location = New System.Drawing.Point(12, 240)
        Me.ChkSetDef.Name = "ChkSetDef"
        Me.ChkSetDef.Size = New System.Drawing.Size(300, 20)
        Me.ChkSetDef.TabIndex = 13
        Me.ChkSetDef.Text = "Set As Default"
        Me.ChkSetDef.UseVisualStyleBackColor = True
        '
        'ChkBlnkLine
        '
        Me.ChkBlnkLine.Location = New System.Drawing.Point(12, 264)
        Me.ChkBlnkLine.Name = "ChkBlnkLine"
        Me.ChkBlnkLine.Size = New System.Drawing.Size(300, 20)
        Me.ChkBlnkLine.TabIndex = 14
        Me.ChkBlnkLine.Text = "Insert Blank Line After Each Product"
        Me.ChkBlnkLine.UseVisualStyleBackColor = True
        '
        'ChkTouchLine
        '
        Me.ChkTouchLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkTouchLine.Name = "ChkTouchLine"
        Me.ChkTouchLine.Size = New System.Drawing.Size(620, 24)
        Me.ChkTouchLine.TabIndex = 1
        Me.ChkTouchLine.Text = "Touchline: show the contracts that have market data"
        Me.ChkTouchLine.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.btnMoveUp)
        Me.Panel5.Controls.Add(Me.btnMoveDown)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(90, 300)
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Location = New System.Drawing.Point(6, 10)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(80, 24)
        Me.btnMoveUp.Text = "Move &Up"
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Location = New System.Drawing.Point(6, 40)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(80, 24)
        Me.btnMoveDown.Text = "Move &Down"
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'SeriesGrid
        '
        Me.SeriesGrid.AccessibleDescription = "SeriesGrid"
        Me.SeriesGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SeriesGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SeriesGrid.Name = "SeriesGrid"
        Me.SeriesGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SeriesGrid_Sheet1})
        Me.SeriesGrid.TabIndex = 0
        '
        'SeriesGrid_Sheet1
        '
        Me.SeriesGrid_Sheet1.Reset()
        Me.SeriesGrid_Sheet1.SheetName = "Sheet1"
        Me.SeriesGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.SeriesGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SeriesGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.SeriesGrid_Sheet1.RowHeader.Visible = False
        Me.SeriesGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        '
        'NewSeriesGrid
        '
        Me.NewSeriesGrid.AccessibleDescription = "NewSeriesGrid"
        Me.NewSeriesGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NewSeriesGrid.Dock = System.Windows.Forms.DockStyle.Right
        Me.NewSeriesGrid.Name = "NewSeriesGrid"
        Me.NewSeriesGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.NewSeriesGrid_Sheet1})
        Me.NewSeriesGrid.Size = New System.Drawing.Size(10, 100)
        Me.NewSeriesGrid.Visible = False
        '
        'NewSeriesGrid_Sheet1
        '
        Me.NewSeriesGrid_Sheet1.Reset()
        Me.NewSeriesGrid_Sheet1.SheetName = "Sheet1"
        Me.NewSeriesGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.NewSeriesGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.NewSeriesGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.NewSeriesGrid_Sheet1.RowHeader.Visible = False
        Me.NewSeriesGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        '
        'ColorGrid
        '
        Me.ColorGrid.AccessibleDescription = "ColorGrid"
        Me.ColorGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ColorGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColorGrid.Name = "ColorGrid"
        Me.ColorGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.ColorGrid_Sheet1})
        Me.ColorGrid.TabIndex = 0
        '
        'ColorGrid_Sheet1
        '
        Me.ColorGrid_Sheet1.Reset()
        Me.ColorGrid_Sheet1.SheetName = "Sheet1"
        Me.ColorGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.ColorGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ColorGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.ColorGrid_Sheet1.ColumnCount = 12
        Me.ColorGrid_Sheet1.RowCount = 31
        Me.ColorGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Cell
        '
        'ExpGrid
        '
        Me.ExpGrid.AccessibleDescription = "ExpGrid"
        Me.ExpGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExpGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpGrid.Name = "ExpGrid"
        Me.ExpGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.ExpGrid_Sheet1})
        Me.ExpGrid.TabIndex = 0
        '
        'ExpGrid_Sheet1
        '
        Me.ExpGrid_Sheet1.Reset()
        Me.ExpGrid_Sheet1.SheetName = "Sheet1"
        Me.ExpGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.ExpGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ExpGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.ExpGrid_Sheet1.RowHeader.Visible = False
        Me.ExpGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        '
        'NewExpGrid
        '
        Me.NewExpGrid.AccessibleDescription = "NewExpGrid"
        Me.NewExpGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NewExpGrid.Dock = System.Windows.Forms.DockStyle.Right
        Me.NewExpGrid.Name = "NewExpGrid"
        Me.NewExpGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.NewExpGrid_Sheet1})
        Me.NewExpGrid.Size = New System.Drawing.Size(10, 100)
        Me.NewExpGrid.Visible = False
        '
        'NewExpGrid_Sheet1
        '
        Me.NewExpGrid_Sheet1.Reset()
        Me.NewExpGrid_Sheet1.SheetName = "Sheet1"
        Me.NewExpGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.NewExpGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.NewExpGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.NewExpGrid_Sheet1.RowHeader.Visible = False
        Me.NewExpGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.LightSlateGray
        Me.Panel3.Controls.Add(Me.btnConfirm)
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Name = "Panel3"
        Me.Panel3.TabIndex = 2
        '
        'btnConfirm
        '
        Me.btnConfirm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConfirm.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnConfirm.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.btnConfirm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnConfirm.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfirm.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btnConfirm.Location = New System.Drawing.Point(470, 8)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(74, 26)
        Me.btnConfirm.TabIndex = 1
        Me.btnConfirm.Text = "&Save"
        Me.btnConfirm.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btnCancel.Location = New System.Drawing.Point(550, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 26)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmWMConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(640, 420)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWMConfig"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Market Watch Configuration"
        CType(Me.udFrozenCl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udZoomFactor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SeriesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewSeriesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExpGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewExpGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SeriesGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewSeriesGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExpGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewExpGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblExpDet As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMWName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents udFrozenCl As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents udZoomFactor As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblHDFG As System.Windows.Forms.Label
    Friend WithEvents btnHFG As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblHBG As System.Windows.Forms.Label
    Friend WithEvents btnHBG As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblForeColor As System.Windows.Forms.Label
    Friend WithEvents btnFG As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblBackColor As System.Windows.Forms.Label
    Friend WithEvents btnBG As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblERowFG As System.Windows.Forms.Label
    Friend WithEvents btnERFG As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblERBG As System.Windows.Forms.Label
    Friend WithEvents btnERBG As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblSRowFG As System.Windows.Forms.Label
    Friend WithEvents btnSRFG As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblSRowBG As System.Windows.Forms.Label
    Friend WithEvents btnSRBG As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents btnFont As System.Windows.Forms.Button
    Friend WithEvents ChkSetDef As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBlnkLine As System.Windows.Forms.CheckBox
    Friend WithEvents ChkTouchLine As System.Windows.Forms.CheckBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnConfirm As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents SeriesGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SeriesGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents NewSeriesGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents NewSeriesGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ColorGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents ColorGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ExpGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents ExpGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents NewExpGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents NewExpGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
End Class
