<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAlert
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
        Dim LineBorder1 As FarPoint.Win.Input.LineBorder = New FarPoint.Win.Input.LineBorder(System.Drawing.SystemColors.WindowFrame)
        Dim LineBorder2 As FarPoint.Win.Input.LineBorder = New FarPoint.Win.Input.LineBorder(System.Drawing.SystemColors.WindowFrame)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAlert))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.MainGrid = New FarPoint.Win.Spread.FpSpread()
        Me.MainGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.OptNone = New System.Windows.Forms.RadioButton()
        Me.OptMillion = New System.Windows.Forms.RadioButton()
        Me.OptLakhs = New System.Windows.Forms.RadioButton()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.OptBlue = New System.Windows.Forms.RadioButton()
        Me.OptRed = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.OptWtAvgPrice = New System.Windows.Forms.RadioButton()
        Me.OptLastTradePrice = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkSingleEnterOrderSub = New System.Windows.Forms.CheckBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.optNoAction = New System.Windows.Forms.RadioButton()
        Me.optAutoSquareOff = New System.Windows.Forms.RadioButton()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.OptAltEnter = New System.Windows.Forms.RadioButton()
        Me.OptALTOnly = New System.Windows.Forms.RadioButton()
        Me.OptEnterEnter = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.OptMarketLots = New System.Windows.Forms.RadioButton()
        Me.OptMarketQty = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtQtyMktLots = New FarPoint.Win.Input.FpInteger()
        Me.txtProtection = New FarPoint.Win.Input.FpInteger()
        Me.cmbClientCode = New System.Windows.Forms.ComboBox()
        Me.cmbClientType = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.OptComma = New System.Windows.Forms.RadioButton()
        Me.OptPipe = New System.Windows.Forms.RadioButton()
        Me.ChkBeeponTrade = New System.Windows.Forms.CheckBox()
        Me.ChkDispTooltips = New System.Windows.Forms.CheckBox()
        Me.ChkShowTips = New System.Windows.Forms.CheckBox()
        Me.ChkInstSubmittion = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ChkDeletion = New System.Windows.Forms.CheckBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnConfirm = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.chkAutoLogoff = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox9)
        Me.Panel1.Controls.Add(Me.GroupBox4)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(766, 350)
        Me.Panel1.TabIndex = 5
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.MainGrid)
        Me.GroupBox9.Location = New System.Drawing.Point(4, 172)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(759, 163)
        Me.GroupBox9.TabIndex = 1
        Me.GroupBox9.TabStop = False
        '
        'MainGrid
        '
        Me.MainGrid.AccessibleDescription = "MainGrid"
        Me.MainGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainGrid.EditModeReplace = True
        Me.MainGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.MainGrid.Location = New System.Drawing.Point(3, 16)
        Me.MainGrid.Name = "MainGrid"
        Me.MainGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.MainGrid_Sheet1})
        Me.MainGrid.Size = New System.Drawing.Size(753, 144)
        Me.MainGrid.TabIndex = 0
        Me.MainGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'MainGrid_Sheet1
        '
        Me.MainGrid_Sheet1.Reset()
        Me.MainGrid_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.MainGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.MainGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("AlmevikGridSkin", System.Drawing.SystemColors.Control, System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Silver, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Silver, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.CornflowerBlue, System.Drawing.Color.Empty, System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer)), True, False, False, True, False, True, False, False, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        Me.MainGrid_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.MainGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.MainGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.MainGrid_Sheet1.ColumnHeader.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.ThickSolid, System.Drawing.Color.Silver)
        Me.MainGrid_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.MainGrid_Sheet1.ColumnHeader.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.ThickSolid, System.Drawing.Color.Silver)
        Me.MainGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.MainGrid_Sheet1.DefaultStyle.Locked = False
        Me.MainGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.MainGrid_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.MainGrid_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.MainGrid_Sheet1.RowHeader.Visible = False
        Me.MainGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Cell
        Me.MainGrid_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.MainGrid_Sheet1.SheetCornerStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.SheetCornerStyle.Locked = False
        Me.MainGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.MainGrid_Sheet1.SheetCornerVerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.ThickSolid, System.Drawing.Color.Silver)
        Me.MainGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox8)
        Me.GroupBox4.Controls.Add(Me.GroupBox7)
        Me.GroupBox4.Controls.Add(Me.GroupBox6)
        Me.GroupBox4.Location = New System.Drawing.Point(797, 9)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(10, 241)
        Me.GroupBox4.TabIndex = 22
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Visible = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.OptNone)
        Me.GroupBox8.Controls.Add(Me.OptMillion)
        Me.GroupBox8.Controls.Add(Me.OptLakhs)
        Me.GroupBox8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox8.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.GroupBox8.Location = New System.Drawing.Point(6, 67)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(137, 22)
        Me.GroupBox8.TabIndex = 27
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Currency Format"
        Me.GroupBox8.Visible = False
        '
        'OptNone
        '
        Me.OptNone.AutoSize = True
        Me.OptNone.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptNone.Location = New System.Drawing.Point(12, 73)
        Me.OptNone.Name = "OptNone"
        Me.OptNone.Size = New System.Drawing.Size(56, 20)
        Me.OptNone.TabIndex = 30
        Me.OptNone.TabStop = True
        Me.OptNone.Text = "None"
        Me.OptNone.UseVisualStyleBackColor = True
        '
        'OptMillion
        '
        Me.OptMillion.AutoSize = True
        Me.OptMillion.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptMillion.Location = New System.Drawing.Point(12, 47)
        Me.OptMillion.Name = "OptMillion"
        Me.OptMillion.Size = New System.Drawing.Size(70, 20)
        Me.OptMillion.TabIndex = 29
        Me.OptMillion.TabStop = True
        Me.OptMillion.Text = "Millions"
        Me.OptMillion.UseVisualStyleBackColor = True
        '
        'OptLakhs
        '
        Me.OptLakhs.AutoSize = True
        Me.OptLakhs.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptLakhs.Location = New System.Drawing.Point(12, 21)
        Me.OptLakhs.Name = "OptLakhs"
        Me.OptLakhs.Size = New System.Drawing.Size(61, 20)
        Me.OptLakhs.TabIndex = 28
        Me.OptLakhs.TabStop = True
        Me.OptLakhs.Text = "Lakhs"
        Me.OptLakhs.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.OptBlue)
        Me.GroupBox7.Controls.Add(Me.OptRed)
        Me.GroupBox7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox7.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.GroupBox7.Location = New System.Drawing.Point(4, 12)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(137, 22)
        Me.GroupBox7.TabIndex = 21
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Buy Colour"
        Me.GroupBox7.Visible = False
        '
        'OptBlue
        '
        Me.OptBlue.AutoSize = True
        Me.OptBlue.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptBlue.Location = New System.Drawing.Point(12, 49)
        Me.OptBlue.Name = "OptBlue"
        Me.OptBlue.Size = New System.Drawing.Size(52, 20)
        Me.OptBlue.TabIndex = 23
        Me.OptBlue.TabStop = True
        Me.OptBlue.Text = "Blue"
        Me.OptBlue.UseVisualStyleBackColor = True
        '
        'OptRed
        '
        Me.OptRed.AutoSize = True
        Me.OptRed.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptRed.Location = New System.Drawing.Point(12, 21)
        Me.OptRed.Name = "OptRed"
        Me.OptRed.Size = New System.Drawing.Size(49, 20)
        Me.OptRed.TabIndex = 22
        Me.OptRed.TabStop = True
        Me.OptRed.Text = "Red"
        Me.OptRed.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.OptWtAvgPrice)
        Me.GroupBox6.Controls.Add(Me.OptLastTradePrice)
        Me.GroupBox6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox6.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.GroupBox6.Location = New System.Drawing.Point(3, 40)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(138, 22)
        Me.GroupBox6.TabIndex = 27
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Trend Related To"
        Me.GroupBox6.Visible = False
        '
        'OptWtAvgPrice
        '
        Me.OptWtAvgPrice.AutoSize = True
        Me.OptWtAvgPrice.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptWtAvgPrice.Location = New System.Drawing.Point(12, 47)
        Me.OptWtAvgPrice.Name = "OptWtAvgPrice"
        Me.OptWtAvgPrice.Size = New System.Drawing.Size(109, 20)
        Me.OptWtAvgPrice.TabIndex = 26
        Me.OptWtAvgPrice.TabStop = True
        Me.OptWtAvgPrice.Text = "Wt. Avg. Price"
        Me.OptWtAvgPrice.UseVisualStyleBackColor = True
        '
        'OptLastTradePrice
        '
        Me.OptLastTradePrice.AutoSize = True
        Me.OptLastTradePrice.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptLastTradePrice.Location = New System.Drawing.Point(12, 21)
        Me.OptLastTradePrice.Name = "OptLastTradePrice"
        Me.OptLastTradePrice.Size = New System.Drawing.Size(121, 20)
        Me.OptLastTradePrice.TabIndex = 25
        Me.OptLastTradePrice.TabStop = True
        Me.OptLastTradePrice.Text = "Last Trade Price"
        Me.OptLastTradePrice.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkAutoLogoff)
        Me.GroupBox1.Controls.Add(Me.chkSingleEnterOrderSub)
        Me.GroupBox1.Controls.Add(Me.GroupBox11)
        Me.GroupBox1.Controls.Add(Me.GroupBox10)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.ChkBeeponTrade)
        Me.GroupBox1.Controls.Add(Me.ChkDispTooltips)
        Me.GroupBox1.Controls.Add(Me.ChkShowTips)
        Me.GroupBox1.Controls.Add(Me.ChkInstSubmittion)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ChkDeletion)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(4, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(759, 163)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'chkSingleEnterOrderSub
        '
        Me.chkSingleEnterOrderSub.AutoSize = True
        Me.chkSingleEnterOrderSub.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSingleEnterOrderSub.Location = New System.Drawing.Point(15, 110)
        Me.chkSingleEnterOrderSub.Name = "chkSingleEnterOrderSub"
        Me.chkSingleEnterOrderSub.Size = New System.Drawing.Size(197, 19)
        Me.chkSingleEnterOrderSub.TabIndex = 16
        Me.chkSingleEnterOrderSub.Text = "Single Enter Order Submission"
        Me.chkSingleEnterOrderSub.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.optNoAction)
        Me.GroupBox11.Controls.Add(Me.optAutoSquareOff)
        Me.GroupBox11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox11.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.GroupBox11.Location = New System.Drawing.Point(513, 84)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(228, 73)
        Me.GroupBox11.TabIndex = 15
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Spread failover action"
        '
        'optNoAction
        '
        Me.optNoAction.AutoSize = True
        Me.optNoAction.Checked = True
        Me.optNoAction.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.optNoAction.Location = New System.Drawing.Point(12, 47)
        Me.optNoAction.Name = "optNoAction"
        Me.optNoAction.Size = New System.Drawing.Size(81, 20)
        Me.optNoAction.TabIndex = 1
        Me.optNoAction.TabStop = True
        Me.optNoAction.Text = "No action"
        Me.optNoAction.UseVisualStyleBackColor = True
        '
        'optAutoSquareOff
        '
        Me.optAutoSquareOff.AutoSize = True
        Me.optAutoSquareOff.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.optAutoSquareOff.Location = New System.Drawing.Point(12, 21)
        Me.optAutoSquareOff.Name = "optAutoSquareOff"
        Me.optAutoSquareOff.Size = New System.Drawing.Size(118, 20)
        Me.optAutoSquareOff.TabIndex = 0
        Me.optAutoSquareOff.Text = "Auto Square Off"
        Me.optAutoSquareOff.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.OptAltEnter)
        Me.GroupBox10.Controls.Add(Me.OptALTOnly)
        Me.GroupBox10.Controls.Add(Me.OptEnterEnter)
        Me.GroupBox10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox10.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.GroupBox10.Location = New System.Drawing.Point(241, 162)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(178, 22)
        Me.GroupBox10.TabIndex = 5
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Order Submission Key"
        Me.GroupBox10.Visible = False
        '
        'OptAltEnter
        '
        Me.OptAltEnter.AutoSize = True
        Me.OptAltEnter.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptAltEnter.Location = New System.Drawing.Point(12, 47)
        Me.OptAltEnter.Name = "OptAltEnter"
        Me.OptAltEnter.Size = New System.Drawing.Size(119, 20)
        Me.OptAltEnter.TabIndex = 1
        Me.OptAltEnter.Text = "ALT - L &&  Enter"
        Me.OptAltEnter.UseVisualStyleBackColor = True
        '
        'OptALTOnly
        '
        Me.OptALTOnly.AutoSize = True
        Me.OptALTOnly.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptALTOnly.Location = New System.Drawing.Point(12, 21)
        Me.OptALTOnly.Name = "OptALTOnly"
        Me.OptALTOnly.Size = New System.Drawing.Size(67, 20)
        Me.OptALTOnly.TabIndex = 0
        Me.OptALTOnly.Text = "ALT - L"
        Me.OptALTOnly.UseVisualStyleBackColor = True
        '
        'OptEnterEnter
        '
        Me.OptEnterEnter.Checked = True
        Me.OptEnterEnter.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptEnterEnter.Location = New System.Drawing.Point(12, 72)
        Me.OptEnterEnter.Name = "OptEnterEnter"
        Me.OptEnterEnter.Size = New System.Drawing.Size(163, 20)
        Me.OptEnterEnter.TabIndex = 2
        Me.OptEnterEnter.TabStop = True
        Me.OptEnterEnter.Text = "ALT - L && Enter + Enter"
        Me.OptEnterEnter.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.OptMarketLots)
        Me.GroupBox3.Controls.Add(Me.OptMarketQty)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.GroupBox3.Location = New System.Drawing.Point(241, 190)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(177, 37)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Quantity"
        Me.GroupBox3.Visible = False
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(36, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 20)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "(in Market Lots)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OptMarketLots
        '
        Me.OptMarketLots.AutoSize = True
        Me.OptMarketLots.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptMarketLots.Location = New System.Drawing.Point(12, 49)
        Me.OptMarketLots.Name = "OptMarketLots"
        Me.OptMarketLots.Size = New System.Drawing.Size(79, 20)
        Me.OptMarketLots.TabIndex = 16
        Me.OptMarketLots.TabStop = True
        Me.OptMarketLots.Text = "Quantity "
        Me.OptMarketLots.UseVisualStyleBackColor = True
        '
        'OptMarketQty
        '
        Me.OptMarketQty.AutoSize = True
        Me.OptMarketQty.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptMarketQty.Location = New System.Drawing.Point(12, 21)
        Me.OptMarketQty.Name = "OptMarketQty"
        Me.OptMarketQty.Size = New System.Drawing.Size(119, 20)
        Me.OptMarketQty.TabIndex = 15
        Me.OptMarketQty.TabStop = True
        Me.OptMarketQty.Text = "Market Quantity"
        Me.OptMarketQty.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtQtyMktLots)
        Me.GroupBox2.Controls.Add(Me.txtProtection)
        Me.GroupBox2.Controls.Add(Me.cmbClientCode)
        Me.GroupBox2.Controls.Add(Me.cmbClientType)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox2.Location = New System.Drawing.Point(235, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(268, 153)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(7, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Quantity"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtQtyMktLots
        '
        Me.txtQtyMktLots.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Center
        Me.txtQtyMktLots.AllowClipboardKeys = True
        Me.txtQtyMktLots.Border = LineBorder1
        Me.txtQtyMktLots.ButtonMarginColor = System.Drawing.SystemColors.Control
        Me.txtQtyMktLots.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQtyMktLots.InvalidColor = System.Drawing.SystemColors.Window
        Me.txtQtyMktLots.Location = New System.Drawing.Point(87, 67)
        Me.txtQtyMktLots.MaxValue = 65536
        Me.txtQtyMktLots.MinValue = 0
        Me.txtQtyMktLots.Name = "txtQtyMktLots"
        Me.txtQtyMktLots.Size = New System.Drawing.Size(75, 18)
        Me.txtQtyMktLots.TabIndex = 4
        Me.txtQtyMktLots.Text = ""
        '
        'txtProtection
        '
        Me.txtProtection.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Center
        Me.txtProtection.AllowClipboardKeys = True
        Me.txtProtection.Border = LineBorder2
        Me.txtProtection.ButtonMarginColor = System.Drawing.SystemColors.Control
        Me.txtProtection.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProtection.InvalidColor = System.Drawing.SystemColors.Window
        Me.txtProtection.Location = New System.Drawing.Point(87, 41)
        Me.txtProtection.MaxValue = 65536
        Me.txtProtection.MinValue = 0
        Me.txtProtection.Name = "txtProtection"
        Me.txtProtection.Size = New System.Drawing.Size(75, 18)
        Me.txtProtection.TabIndex = 2
        Me.txtProtection.Text = ""
        '
        'cmbClientCode
        '
        Me.cmbClientCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbClientCode.FormattingEnabled = True
        Me.cmbClientCode.Location = New System.Drawing.Point(87, 122)
        Me.cmbClientCode.Name = "cmbClientCode"
        Me.cmbClientCode.Size = New System.Drawing.Size(142, 21)
        Me.cmbClientCode.Sorted = True
        Me.cmbClientCode.TabIndex = 8
        '
        'cmbClientType
        '
        Me.cmbClientType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClientType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientType.FormattingEnabled = True
        Me.cmbClientType.Items.AddRange(New Object() {"O", "N", "I"})
        Me.cmbClientType.Location = New System.Drawing.Point(87, 93)
        Me.cmbClientType.Name = "cmbClientType"
        Me.cmbClientType.Size = New System.Drawing.Size(40, 21)
        Me.cmbClientType.TabIndex = 6
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Black
        Me.Label20.Location = New System.Drawing.Point(7, 119)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(75, 16)
        Me.Label20.TabIndex = 7
        Me.Label20.Text = "Client Code"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(7, 93)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(75, 16)
        Me.Label19.TabIndex = 5
        Me.Label19.Text = "Client Type"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(7, 15)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(101, 16)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Default Values :"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(7, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Protection"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.OptComma)
        Me.GroupBox5.Controls.Add(Me.OptPipe)
        Me.GroupBox5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.GroupBox5.Location = New System.Drawing.Point(513, 7)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(228, 73)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Flat File Delimiters"
        '
        'OptComma
        '
        Me.OptComma.AutoSize = True
        Me.OptComma.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptComma.Location = New System.Drawing.Point(12, 47)
        Me.OptComma.Name = "OptComma"
        Me.OptComma.Size = New System.Drawing.Size(71, 20)
        Me.OptComma.TabIndex = 1
        Me.OptComma.Text = "Comma"
        Me.OptComma.UseVisualStyleBackColor = True
        '
        'OptPipe
        '
        Me.OptPipe.AutoSize = True
        Me.OptPipe.Checked = True
        Me.OptPipe.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.OptPipe.Location = New System.Drawing.Point(12, 21)
        Me.OptPipe.Name = "OptPipe"
        Me.OptPipe.Size = New System.Drawing.Size(52, 20)
        Me.OptPipe.TabIndex = 0
        Me.OptPipe.TabStop = True
        Me.OptPipe.Text = "Pipe"
        Me.OptPipe.UseVisualStyleBackColor = True
        '
        'ChkBeeponTrade
        '
        Me.ChkBeeponTrade.AutoSize = True
        Me.ChkBeeponTrade.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkBeeponTrade.Location = New System.Drawing.Point(15, 85)
        Me.ChkBeeponTrade.Name = "ChkBeeponTrade"
        Me.ChkBeeponTrade.Size = New System.Drawing.Size(107, 19)
        Me.ChkBeeponTrade.TabIndex = 3
        Me.ChkBeeponTrade.Text = "Beep on Trade"
        Me.ChkBeeponTrade.UseVisualStyleBackColor = True
        '
        'ChkDispTooltips
        '
        Me.ChkDispTooltips.AutoSize = True
        Me.ChkDispTooltips.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkDispTooltips.Location = New System.Drawing.Point(15, 166)
        Me.ChkDispTooltips.Name = "ChkDispTooltips"
        Me.ChkDispTooltips.Size = New System.Drawing.Size(113, 19)
        Me.ChkDispTooltips.TabIndex = 4
        Me.ChkDispTooltips.Text = "Display Tooltips"
        Me.ChkDispTooltips.UseVisualStyleBackColor = True
        Me.ChkDispTooltips.Visible = False
        '
        'ChkShowTips
        '
        Me.ChkShowTips.AutoSize = True
        Me.ChkShowTips.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkShowTips.Location = New System.Drawing.Point(6, 204)
        Me.ChkShowTips.Name = "ChkShowTips"
        Me.ChkShowTips.Size = New System.Drawing.Size(137, 19)
        Me.ChkShowTips.TabIndex = 3
        Me.ChkShowTips.Text = "Show tips at start up"
        Me.ChkShowTips.UseVisualStyleBackColor = True
        Me.ChkShowTips.Visible = False
        '
        'ChkInstSubmittion
        '
        Me.ChkInstSubmittion.AutoSize = True
        Me.ChkInstSubmittion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkInstSubmittion.Location = New System.Drawing.Point(15, 60)
        Me.ChkInstSubmittion.Name = "ChkInstSubmittion"
        Me.ChkInstSubmittion.Size = New System.Drawing.Size(159, 19)
        Me.ChkInstSubmittion.TabIndex = 2
        Me.ChkInstSubmittion.Text = "Institutional Submission"
        Me.ChkInstSubmittion.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Confirmations :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChkDeletion
        '
        Me.ChkDeletion.AutoSize = True
        Me.ChkDeletion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkDeletion.Location = New System.Drawing.Point(15, 35)
        Me.ChkDeletion.Name = "ChkDeletion"
        Me.ChkDeletion.Size = New System.Drawing.Size(72, 19)
        Me.ChkDeletion.TabIndex = 1
        Me.ChkDeletion.Text = "Deletion"
        Me.ChkDeletion.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.LightSlateGray
        Me.Panel3.Controls.Add(Me.btnConfirm)
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 359)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(766, 38)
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
        Me.btnConfirm.Image = CType(resources.GetObject("btnConfirm.Image"), System.Drawing.Image)
        Me.btnConfirm.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnConfirm.Location = New System.Drawing.Point(607, 6)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(70, 26)
        Me.btnConfirm.TabIndex = 0
        Me.btnConfirm.Text = "&Save"
        Me.btnConfirm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(683, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 26)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 44.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(772, 400)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'chkAutoLogoff
        '
        Me.chkAutoLogoff.AutoSize = True
        Me.chkAutoLogoff.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoLogoff.Location = New System.Drawing.Point(15, 135)
        Me.chkAutoLogoff.Name = "chkAutoLogoff"
        Me.chkAutoLogoff.Size = New System.Drawing.Size(214, 19)
        Me.chkAutoLogoff.TabIndex = 17
        Me.chkAutoLogoff.Text = "Auto Logoff after 15 min of Inaction"
        Me.chkAutoLogoff.UseVisualStyleBackColor = True
        '
        'frmAlert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(772, 400)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmAlert"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Alert Settings"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnConfirm As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ChkDeletion As System.Windows.Forms.CheckBox
    Friend WithEvents ChkInstSubmittion As System.Windows.Forms.CheckBox
    Friend WithEvents ChkShowTips As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBeeponTrade As System.Windows.Forms.CheckBox
    Friend WithEvents ChkDispTooltips As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cmbClientType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbClientCode As System.Windows.Forms.ComboBox
    Friend WithEvents txtProtection As FarPoint.Win.Input.FpInteger
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents OptMarketQty As System.Windows.Forms.RadioButton
    Friend WithEvents OptMarketLots As System.Windows.Forms.RadioButton
    Friend WithEvents txtQtyMktLots As FarPoint.Win.Input.FpInteger
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents OptComma As System.Windows.Forms.RadioButton
    Friend WithEvents OptPipe As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents OptWtAvgPrice As System.Windows.Forms.RadioButton
    Friend WithEvents OptLastTradePrice As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents OptBlue As System.Windows.Forms.RadioButton
    Friend WithEvents OptRed As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents OptMillion As System.Windows.Forms.RadioButton
    Friend WithEvents OptLakhs As System.Windows.Forms.RadioButton
    Friend WithEvents OptNone As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents MainGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents MainGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents OptAltEnter As System.Windows.Forms.RadioButton
    Friend WithEvents OptALTOnly As System.Windows.Forms.RadioButton
    Friend WithEvents OptEnterEnter As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents optNoAction As System.Windows.Forms.RadioButton
    Friend WithEvents optAutoSquareOff As System.Windows.Forms.RadioButton
    Friend WithEvents chkSingleEnterOrderSub As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoLogoff As CheckBox
End Class
