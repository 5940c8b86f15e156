<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMarginCollRep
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
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMarginCollRep))
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
		Me.Panel4 = New System.Windows.Forms.Panel()
		Me.lblTotalIM = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.lblTotalMTM = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.lblReplyText = New System.Windows.Forms.Label()
		Me.lblReplyImage = New System.Windows.Forms.Label()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
		Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
		Me.llGrouping = New System.Windows.Forms.LinkLabel()
		Me.cbGroupingPolicy = New System.Windows.Forms.ComboBox()
		Me.lblGroupingPolicy = New System.Windows.Forms.Label()
		Me.lblSearch = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Panel3 = New System.Windows.Forms.Panel()
		Me.BtnPrint = New System.Windows.Forms.Button()
		Me.btnRefresh = New System.Windows.Forms.Button()
		Me.TextBox1 = New System.Windows.Forms.TextBox()
		Me.btnChange = New System.Windows.Forms.Button()
		Me.btnLoad = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.MainGrid = New FarPoint.Win.Spread.FpSpread()
		Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.MnuMark = New System.Windows.Forms.ToolStripMenuItem()
		Me.MnuExpToxlswithHD = New System.Windows.Forms.ToolStripMenuItem()
		Me.ExportToXmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.ExportToCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.ExportToPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.ExportToHTMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.MainGrid_Sheet2 = New FarPoint.Win.Spread.SheetView()
		Me.MainGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
		Me.TableLayoutPanel1.SuspendLayout()
		Me.Panel4.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.FlowLayoutPanel1.SuspendLayout()
		Me.Panel3.SuspendLayout()
		CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ContextMenuStrip1.SuspendLayout()
		CType(Me.MainGrid_Sheet2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.ColumnCount = 1
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 0, 2)
		Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 4)
		Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 3)
		Me.TableLayoutPanel1.Controls.Add(Me.MainGrid, 0, 1)
		Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 5
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 243.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(522, 381)
		Me.TableLayoutPanel1.TabIndex = 0
		'
		'Panel4
		'
		Me.Panel4.BackColor = System.Drawing.Color.LightSlateGray
		Me.Panel4.Controls.Add(Me.lblTotalIM)
		Me.Panel4.Controls.Add(Me.Label3)
		Me.Panel4.Controls.Add(Me.lblTotalMTM)
		Me.Panel4.Controls.Add(Me.Label1)
		Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel4.Location = New System.Drawing.Point(3, 276)
		Me.Panel4.Name = "Panel4"
		Me.Panel4.Size = New System.Drawing.Size(516, 37)
		Me.Panel4.TabIndex = 4
		'
		'lblTotalIM
		'
		Me.lblTotalIM.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTotalIM.BackColor = System.Drawing.Color.Transparent
		Me.lblTotalIM.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
		Me.lblTotalIM.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.lblTotalIM.Location = New System.Drawing.Point(397, 11)
		Me.lblTotalIM.Name = "lblTotalIM"
		Me.lblTotalIM.Size = New System.Drawing.Size(110, 15)
		Me.lblTotalIM.TabIndex = 3
		Me.lblTotalIM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label3
		'
		Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
		Me.Label3.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.Label3.Location = New System.Drawing.Point(340, 11)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(50, 15)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "Total IM"
		'
		'lblTotalMTM
		'
		Me.lblTotalMTM.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTotalMTM.BackColor = System.Drawing.Color.Transparent
		Me.lblTotalMTM.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
		Me.lblTotalMTM.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.lblTotalMTM.Location = New System.Drawing.Point(210, 11)
		Me.lblTotalMTM.Name = "lblTotalMTM"
		Me.lblTotalMTM.Size = New System.Drawing.Size(110, 15)
		Me.lblTotalMTM.TabIndex = 1
		Me.lblTotalMTM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label1
		'
		Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
		Me.Label1.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.Label1.Location = New System.Drawing.Point(127, 11)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(64, 15)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Total MTM"
		'
		'Panel1
		'
		Me.Panel1.BackColor = System.Drawing.Color.Ivory
		Me.Panel1.Controls.Add(Me.lblReplyText)
		Me.Panel1.Controls.Add(Me.lblReplyImage)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel1.Location = New System.Drawing.Point(3, 359)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(516, 19)
		Me.Panel1.TabIndex = 0
		'
		'lblReplyText
		'
		Me.lblReplyText.BackColor = System.Drawing.Color.Ivory
		Me.lblReplyText.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lblReplyText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.lblReplyText.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblReplyText.ForeColor = System.Drawing.Color.Blue
		Me.lblReplyText.Location = New System.Drawing.Point(21, 0)
		Me.lblReplyText.Name = "lblReplyText"
		Me.lblReplyText.Size = New System.Drawing.Size(495, 19)
		Me.lblReplyText.TabIndex = 14
		Me.lblReplyText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblReplyImage
		'
		Me.lblReplyImage.BackColor = System.Drawing.Color.Ivory
		Me.lblReplyImage.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblReplyImage.Image = CType(resources.GetObject("lblReplyImage.Image"), System.Drawing.Image)
		Me.lblReplyImage.Location = New System.Drawing.Point(0, 0)
		Me.lblReplyImage.Name = "lblReplyImage"
		Me.lblReplyImage.Size = New System.Drawing.Size(21, 19)
		Me.lblReplyImage.TabIndex = 13
		'
		'Panel2
		'
		Me.Panel2.BackColor = System.Drawing.Color.SteelBlue
		Me.Panel2.Controls.Add(Me.FlowLayoutPanel1)
		Me.Panel2.Controls.Add(Me.lblSearch)
		Me.Panel2.Controls.Add(Me.Label5)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel2.Location = New System.Drawing.Point(3, 3)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(516, 24)
		Me.Panel2.TabIndex = 1
		'
		'FlowLayoutPanel1
		'
		Me.FlowLayoutPanel1.Controls.Add(Me.LinkLabel1)
		Me.FlowLayoutPanel1.Controls.Add(Me.llGrouping)
		Me.FlowLayoutPanel1.Controls.Add(Me.cbGroupingPolicy)
		Me.FlowLayoutPanel1.Controls.Add(Me.lblGroupingPolicy)
		Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Right
		Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
		Me.FlowLayoutPanel1.Location = New System.Drawing.Point(112, 0)
		Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(1)
		Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
		Me.FlowLayoutPanel1.Size = New System.Drawing.Size(404, 24)
		Me.FlowLayoutPanel1.TabIndex = 28
		'
		'LinkLabel1
		'
		Me.LinkLabel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LinkLabel1.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.LinkLabel1.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
		Me.LinkLabel1.LinkColor = System.Drawing.Color.WhiteSmoke
		Me.LinkLabel1.Location = New System.Drawing.Point(325, 0)
		Me.LinkLabel1.Name = "LinkLabel1"
		Me.LinkLabel1.Size = New System.Drawing.Size(76, 24)
		Me.LinkLabel1.TabIndex = 18
		Me.LinkLabel1.TabStop = True
		Me.LinkLabel1.Text = "Apply Filter"
		Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'llGrouping
		'
		Me.llGrouping.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.llGrouping.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.llGrouping.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
		Me.llGrouping.LinkColor = System.Drawing.Color.WhiteSmoke
		Me.llGrouping.Location = New System.Drawing.Point(224, 0)
		Me.llGrouping.Name = "llGrouping"
		Me.llGrouping.Size = New System.Drawing.Size(95, 24)
		Me.llGrouping.TabIndex = 24
		Me.llGrouping.TabStop = True
		Me.llGrouping.Text = "Apply Grouping"
		Me.llGrouping.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'cbGroupingPolicy
		'
		Me.cbGroupingPolicy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbGroupingPolicy.FormattingEnabled = True
		Me.cbGroupingPolicy.Items.AddRange(New Object() {"Collapse All", "Expand All", "Expand Parents"})
		Me.cbGroupingPolicy.Location = New System.Drawing.Point(121, 3)
		Me.cbGroupingPolicy.Name = "cbGroupingPolicy"
		Me.cbGroupingPolicy.Size = New System.Drawing.Size(97, 21)
		Me.cbGroupingPolicy.TabIndex = 25
		Me.cbGroupingPolicy.Visible = False
		'
		'lblGroupingPolicy
		'
		Me.lblGroupingPolicy.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblGroupingPolicy.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.lblGroupingPolicy.Location = New System.Drawing.Point(17, 0)
		Me.lblGroupingPolicy.Name = "lblGroupingPolicy"
		Me.lblGroupingPolicy.Size = New System.Drawing.Size(98, 24)
		Me.lblGroupingPolicy.TabIndex = 26
		Me.lblGroupingPolicy.Text = "Grouping Policy:"
		Me.lblGroupingPolicy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.lblGroupingPolicy.Visible = False
		'
		'lblSearch
		'
		Me.lblSearch.BackColor = System.Drawing.Color.Transparent
		Me.lblSearch.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSearch.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.lblSearch.Location = New System.Drawing.Point(83, 3)
		Me.lblSearch.Name = "lblSearch"
		Me.lblSearch.Size = New System.Drawing.Size(278, 18)
		Me.lblSearch.TabIndex = 25
		Me.lblSearch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label5
		'
		Me.Label5.Dock = System.Windows.Forms.DockStyle.Left
		Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.Label5.Location = New System.Drawing.Point(0, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(54, 24)
		Me.Label5.TabIndex = 17
		Me.Label5.Text = "Search : "
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Panel3
		'
		Me.Panel3.BackColor = System.Drawing.Color.LightSlateGray
		Me.Panel3.Controls.Add(Me.BtnPrint)
		Me.Panel3.Controls.Add(Me.btnRefresh)
		Me.Panel3.Controls.Add(Me.TextBox1)
		Me.Panel3.Controls.Add(Me.btnChange)
		Me.Panel3.Controls.Add(Me.btnLoad)
		Me.Panel3.Controls.Add(Me.btnCancel)
		Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel3.Location = New System.Drawing.Point(3, 319)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(516, 34)
		Me.Panel3.TabIndex = 2
		'
		'BtnPrint
		'
		Me.BtnPrint.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.BtnPrint.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
		Me.BtnPrint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
		Me.BtnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.BtnPrint.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.BtnPrint.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.BtnPrint.Location = New System.Drawing.Point(7, 6)
		Me.BtnPrint.Name = "BtnPrint"
		Me.BtnPrint.Size = New System.Drawing.Size(64, 22)
		Me.BtnPrint.TabIndex = 12
		Me.BtnPrint.Text = "&Print"
		Me.BtnPrint.UseVisualStyleBackColor = True
		'
		'btnRefresh
		'
		Me.btnRefresh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnRefresh.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
		Me.btnRefresh.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
		Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.btnRefresh.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnRefresh.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.btnRefresh.Location = New System.Drawing.Point(374, 6)
		Me.btnRefresh.Name = "btnRefresh"
		Me.btnRefresh.Size = New System.Drawing.Size(64, 22)
		Me.btnRefresh.TabIndex = 6
		Me.btnRefresh.Text = "&Refresh"
		Me.btnRefresh.UseVisualStyleBackColor = True
		'
		'TextBox1
		'
		Me.TextBox1.BackColor = System.Drawing.Color.LightSlateGray
		Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.TextBox1.Location = New System.Drawing.Point(137, 5)
		Me.TextBox1.Multiline = True
		Me.TextBox1.Name = "TextBox1"
		Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.TextBox1.Size = New System.Drawing.Size(152, 29)
		Me.TextBox1.TabIndex = 5
		Me.TextBox1.Visible = False
		'
		'btnChange
		'
		Me.btnChange.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
		Me.btnChange.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
		Me.btnChange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.btnChange.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnChange.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.btnChange.Location = New System.Drawing.Point(70, 6)
		Me.btnChange.Name = "btnChange"
		Me.btnChange.Size = New System.Drawing.Size(64, 25)
		Me.btnChange.TabIndex = 2
		Me.btnChange.Text = "&Change"
		Me.btnChange.UseVisualStyleBackColor = True
		Me.btnChange.Visible = False
		'
		'btnLoad
		'
		Me.btnLoad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnLoad.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
		Me.btnLoad.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
		Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.btnLoad.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnLoad.ForeColor = System.Drawing.Color.WhiteSmoke
		Me.btnLoad.Location = New System.Drawing.Point(140, 6)
		Me.btnLoad.Name = "btnLoad"
		Me.btnLoad.Size = New System.Drawing.Size(64, 25)
		Me.btnLoad.TabIndex = 1
		Me.btnLoad.Text = "&Load"
		Me.btnLoad.UseVisualStyleBackColor = True
		Me.btnLoad.Visible = False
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
		Me.btnCancel.Location = New System.Drawing.Point(444, 5)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(64, 25)
		Me.btnCancel.TabIndex = 0
		Me.btnCancel.Text = "&Close"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'MainGrid
		'
		Me.MainGrid.AccessibleDescription = "MainGrid"
		Me.MainGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.MainGrid.ContextMenuStrip = Me.ContextMenuStrip1
		Me.MainGrid.Dock = System.Windows.Forms.DockStyle.Fill
		Me.MainGrid.HorizontalScrollBarPolicy = CType(0, FarPoint.Win.Spread.ScrollBarPolicy)
		Me.MainGrid.Location = New System.Drawing.Point(3, 33)
		Me.MainGrid.Name = "MainGrid"
		Me.MainGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.MainGrid_Sheet2})
		Me.MainGrid.Size = New System.Drawing.Size(516, 237)
		Me.MainGrid.TabIndex = 3
		Me.MainGrid.VerticalScrollBarPolicy = CType(0, FarPoint.Win.Spread.ScrollBarPolicy)
		'
		'ContextMenuStrip1
		'
		Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuMark, Me.MnuExpToxlswithHD, Me.ExportToXmlToolStripMenuItem, Me.ExportToCSVToolStripMenuItem, Me.ExportToPDFToolStripMenuItem, Me.ExportToHTMLToolStripMenuItem})
		Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
		Me.ContextMenuStrip1.ShowCheckMargin = True
		Me.ContextMenuStrip1.Size = New System.Drawing.Size(265, 136)
		'
		'MnuMark
		'
		Me.MnuMark.Name = "MnuMark"
		Me.MnuMark.Size = New System.Drawing.Size(264, 22)
		Me.MnuMark.Text = "Export to MS Excel"
		'
		'MnuExpToxlswithHD
		'
		Me.MnuExpToxlswithHD.Name = "MnuExpToxlswithHD"
		Me.MnuExpToxlswithHD.Size = New System.Drawing.Size(264, 22)
		Me.MnuExpToxlswithHD.Text = "Export to MS Excel with Headers"
		'
		'ExportToXmlToolStripMenuItem
		'
		Me.ExportToXmlToolStripMenuItem.Name = "ExportToXmlToolStripMenuItem"
		Me.ExportToXmlToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
		Me.ExportToXmlToolStripMenuItem.Text = "Export to XML"
		'
		'ExportToCSVToolStripMenuItem
		'
		Me.ExportToCSVToolStripMenuItem.Name = "ExportToCSVToolStripMenuItem"
		Me.ExportToCSVToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
		Me.ExportToCSVToolStripMenuItem.Text = "Export to CSV"
		'
		'ExportToPDFToolStripMenuItem
		'
		Me.ExportToPDFToolStripMenuItem.Name = "ExportToPDFToolStripMenuItem"
		Me.ExportToPDFToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
		Me.ExportToPDFToolStripMenuItem.Text = "Export to PDF"
		'
		'ExportToHTMLToolStripMenuItem
		'
		Me.ExportToHTMLToolStripMenuItem.Name = "ExportToHTMLToolStripMenuItem"
		Me.ExportToHTMLToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
		Me.ExportToHTMLToolStripMenuItem.Text = "Export to HTML"
		'
		'MainGrid_Sheet2
		'
		Me.MainGrid_Sheet2.Reset()
		Me.MainGrid_Sheet2.SheetName = "Sheet1"
		'
		'MainGrid_Sheet1
		'
		Me.MainGrid_Sheet1.Reset()
		Me.MainGrid_Sheet1.SheetName = "Sheet1"
		'Formulas and custom names must be loaded with R1C1 reference style
		Me.MainGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
		Me.MainGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("AlmevikGridSkin", System.Drawing.SystemColors.Control, System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Silver, CType(2, FarPoint.Win.Spread.GridLines), System.Drawing.Color.Silver, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.CornflowerBlue, System.Drawing.Color.Empty, System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer)), True, False, False, True, False, True, False, False, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
		Me.MainGrid_Sheet1.ColumnFooter.Columns.Default.VisualStyles = CType(0, FarPoint.Win.VisualStyles)
		Me.MainGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.MainGrid_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
		Me.MainGrid_Sheet1.ColumnFooter.Rows.Default.VisualStyles = CType(0, FarPoint.Win.VisualStyles)
		Me.MainGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.MainGrid_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
		Me.MainGrid_Sheet1.ColumnHeader.Columns.Default.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
		Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
		Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Locked = False
		Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
		Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
		Me.MainGrid_Sheet1.ColumnHeader.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(CType(3, FarPoint.Win.Spread.GridLineType), System.Drawing.Color.Silver)
		Me.MainGrid_Sheet1.ColumnHeader.Rows.Default.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
		Me.MainGrid_Sheet1.ColumnHeader.VerticalGridLine = New FarPoint.Win.Spread.GridLine(CType(3, FarPoint.Win.Spread.GridLineType), System.Drawing.Color.Silver)
		Me.MainGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
		Me.MainGrid_Sheet1.DefaultStyle.Locked = False
		Me.MainGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.MainGrid_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
		Me.MainGrid_Sheet1.RowHeader.Columns.Default.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
		Me.MainGrid_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
		Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Locked = False
		Me.MainGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
		Me.MainGrid_Sheet1.RowHeader.DefaultStyle.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
		Me.MainGrid_Sheet1.RowHeader.Rows.Default.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
		Me.MainGrid_Sheet1.RowHeader.Visible = False
		Me.MainGrid_Sheet1.SelectionUnit = CType(1, FarPoint.Win.Spread.Model.SelectionUnit)
		Me.MainGrid_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
		Me.MainGrid_Sheet1.SheetCornerStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.MainGrid_Sheet1.SheetCornerStyle.Locked = False
		Me.MainGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
		Me.MainGrid_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
		Me.MainGrid_Sheet1.SheetCornerStyle.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
		Me.MainGrid_Sheet1.SheetCornerVerticalGridLine = New FarPoint.Win.Spread.GridLine(CType(3, FarPoint.Win.Spread.GridLineType), System.Drawing.Color.Silver)
		Me.MainGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
		'
		'frmMarginCollRep
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(522, 381)
		Me.Controls.Add(Me.TableLayoutPanel1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.Name = "frmMarginCollRep"
		Me.ShowInTaskbar = False
		Me.Text = "Margin Utilization - MTM Reporting"
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.Panel4.ResumeLayout(False)
		Me.Panel4.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.FlowLayoutPanel1.ResumeLayout(False)
		Me.Panel3.ResumeLayout(False)
		Me.Panel3.PerformLayout()
		CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ContextMenuStrip1.ResumeLayout(False)
		CType(Me.MainGrid_Sheet2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
	Friend WithEvents MainGrid_Sheet1 As FarPoint.Win.Spread.SheetView
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents lblSearch As System.Windows.Forms.Label
	Friend WithEvents MainGrid As FarPoint.Win.Spread.FpSpread
	Friend WithEvents btnLoad As System.Windows.Forms.Button
	Friend WithEvents lblReplyText As System.Windows.Forms.Label
	Friend WithEvents lblReplyImage As System.Windows.Forms.Label
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents Panel4 As System.Windows.Forms.Panel
	Friend WithEvents btnChange As System.Windows.Forms.Button
	Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
	Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents lblTotalIM As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblTotalMTM As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents MnuMark As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuExpToxlswithHD As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ExportToXmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ExportToCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ExportToPDFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ExportToHTMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
	Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
	Friend WithEvents llGrouping As System.Windows.Forms.LinkLabel
	Friend WithEvents cbGroupingPolicy As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroupingPolicy As System.Windows.Forms.Label
    Friend WithEvents MainGrid_Sheet2 As FarPoint.Win.Spread.SheetView
End Class
