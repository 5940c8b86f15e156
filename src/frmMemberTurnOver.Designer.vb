<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMemberTurnOver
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMemberTurnOver))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblTotClearFees = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTotTradeFees = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.llGrouping = New System.Windows.Forms.LinkLabel()
        Me.cbGroupingPolicy = New System.Windows.Forms.ComboBox()
        Me.lblGroupingPolicy = New System.Windows.Forms.Label()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnmemSummary = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.MainGrid = New FarPoint.Win.Spread.FpSpread()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuMark = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuExpToxlswithHD = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToXmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToHTMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblTotClearFees1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblTotTradeFees1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.SubGrid = New FarPoint.Win.Spread.FpSpread()
        Me.SubGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblReplyText = New System.Windows.Forms.Label()
        Me.lblReplyImage = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel4.SuspendLayout
        Me.Panel2.SuspendLayout
        Me.FlowLayoutPanel1.SuspendLayout
        Me.Panel3.SuspendLayout
        CType(Me.MainGrid,System.ComponentModel.ISupportInitialize).BeginInit
        Me.ContextMenuStrip1.SuspendLayout
        CType(Me.MainGrid_Sheet1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel5.SuspendLayout
        Me.Panel6.SuspendLayout
        CType(Me.SubGrid,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SubGrid_Sheet1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel7.SuspendLayout
        Me.Panel1.SuspendLayout
        Me.SuspendLayout
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.MainGrid, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel5, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel6, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel7, 0, 6)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 52!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1012, 444)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(47,Byte),Integer), CType(CType(63,Byte),Integer), CType(CType(115,Byte),Integer))
        Me.Panel4.Controls.Add(Me.lblTotClearFees)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.lblTotTradeFees)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(4, 311)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1004, 41)
        Me.Panel4.TabIndex = 4
        '
        'lblTotClearFees
        '
        Me.lblTotClearFees.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold)
        Me.lblTotClearFees.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblTotClearFees.Location = New System.Drawing.Point(872, 12)
        Me.lblTotClearFees.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotClearFees.Name = "lblTotClearFees"
        Me.lblTotClearFees.Size = New System.Drawing.Size(120, 18)
        Me.lblTotClearFees.TabIndex = 3
        Me.lblTotClearFees.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label3.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label3.Location = New System.Drawing.Point(707, 12)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(146, 18)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Total Clearing Fees"
        '
        'lblTotTradeFees
        '
        Me.lblTotTradeFees.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold)
        Me.lblTotTradeFees.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblTotTradeFees.Location = New System.Drawing.Point(575, 12)
        Me.lblTotTradeFees.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotTradeFees.Name = "lblTotTradeFees"
        Me.lblTotTradeFees.Size = New System.Drawing.Size(120, 18)
        Me.lblTotTradeFees.TabIndex = 1
        Me.lblTotTradeFees.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label1.Location = New System.Drawing.Point(411, 12)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Total Trading Fees "
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(127,Byte),Integer), CType(CType(48,Byte),Integer))
        Me.Panel2.Controls.Add(Me.FlowLayoutPanel1)
        Me.Panel2.Controls.Add(Me.lblSearch)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(4, 4)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1004, 29)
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
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(465, 0)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(1)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(539, 29)
        Me.FlowLayoutPanel1.TabIndex = 28
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LinkLabel1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.LinkLabel1.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabel1.LinkColor = System.Drawing.Color.WhiteSmoke
        Me.LinkLabel1.Location = New System.Drawing.Point(434, 0)
        Me.LinkLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(101, 30)
        Me.LinkLabel1.TabIndex = 18
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Apply Filter"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'llGrouping
        '
        Me.llGrouping.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.llGrouping.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.llGrouping.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.llGrouping.LinkColor = System.Drawing.Color.WhiteSmoke
        Me.llGrouping.Location = New System.Drawing.Point(299, 0)
        Me.llGrouping.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.llGrouping.Name = "llGrouping"
        Me.llGrouping.Size = New System.Drawing.Size(127, 30)
        Me.llGrouping.TabIndex = 24
        Me.llGrouping.TabStop = True
        Me.llGrouping.Text = "Apply Grouping"
        Me.llGrouping.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbGroupingPolicy
        '
        Me.cbGroupingPolicy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGroupingPolicy.FormattingEnabled = true
        Me.cbGroupingPolicy.Items.AddRange(New Object() {"Collapse All", "Expand All", "Expand Parents"})
        Me.cbGroupingPolicy.Location = New System.Drawing.Point(163, 4)
        Me.cbGroupingPolicy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbGroupingPolicy.Name = "cbGroupingPolicy"
        Me.cbGroupingPolicy.Size = New System.Drawing.Size(128, 24)
        Me.cbGroupingPolicy.TabIndex = 25
        Me.cbGroupingPolicy.Visible = false
        '
        'lblGroupingPolicy
        '
        Me.lblGroupingPolicy.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblGroupingPolicy.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblGroupingPolicy.Location = New System.Drawing.Point(24, 0)
        Me.lblGroupingPolicy.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGroupingPolicy.Name = "lblGroupingPolicy"
        Me.lblGroupingPolicy.Size = New System.Drawing.Size(131, 30)
        Me.lblGroupingPolicy.TabIndex = 26
        Me.lblGroupingPolicy.Text = "Grouping Policy:"
        Me.lblGroupingPolicy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblGroupingPolicy.Visible = false
        '
        'lblSearch
        '
        Me.lblSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblSearch.BackColor = System.Drawing.Color.Transparent
        Me.lblSearch.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSearch.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblSearch.Location = New System.Drawing.Point(67, 3)
        Me.lblSearch.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(371, 22)
        Me.lblSearch.TabIndex = 25
        Me.lblSearch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label5.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label5.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 29)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Search : "
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(47,Byte),Integer), CType(CType(63,Byte),Integer), CType(CType(115,Byte),Integer))
        Me.Panel3.Controls.Add(Me.btnRefresh)
        Me.Panel3.Controls.Add(Me.btnmemSummary)
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(4, 360)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1004, 44)
        Me.Panel3.TabIndex = 2
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnRefresh.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btnRefresh.Location = New System.Drawing.Point(579, 7)
        Me.btnRefresh.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(85, 33)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = true
        '
        'btnmemSummary
        '
        Me.btnmemSummary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnmemSummary.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnmemSummary.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.btnmemSummary.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnmemSummary.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnmemSummary.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btnmemSummary.Location = New System.Drawing.Point(672, 7)
        Me.btnmemSummary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnmemSummary.Name = "btnmemSummary"
        Me.btnmemSummary.Size = New System.Drawing.Size(225, 33)
        Me.btnmemSummary.TabIndex = 1
        Me.btnmemSummary.Text = "&Member wise Summary >>"
        Me.btnmemSummary.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btnCancel.Location = New System.Drawing.Point(908, 7)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 33)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "&Close"
        Me.btnCancel.UseVisualStyleBackColor = true
        '
        'MainGrid
        '
        Me.MainGrid.AccessibleDescription = "MainGrid"
        Me.MainGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainGrid.ContextMenuStrip = Me.ContextMenuStrip1
        Me.MainGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.MainGrid.Location = New System.Drawing.Point(4, 41)
        Me.MainGrid.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MainGrid.Name = "MainGrid"
        Me.MainGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.MainGrid_Sheet1})
        Me.MainGrid.Size = New System.Drawing.Size(1004, 262)
        Me.MainGrid.TabIndex = 3
        Me.MainGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuMark, Me.MnuExpToxlswithHD, Me.ExportToXmlToolStripMenuItem, Me.ExportToCSVToolStripMenuItem, Me.ExportToPDFToolStripMenuItem, Me.ExportToHTMLToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowCheckMargin = true
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(316, 148)
        '
        'MnuMark
        '
        Me.MnuMark.Name = "MnuMark"
        Me.MnuMark.Size = New System.Drawing.Size(315, 24)
        Me.MnuMark.Text = "Export to MS Excel"
        '
        'MnuExpToxlswithHD
        '
        Me.MnuExpToxlswithHD.Name = "MnuExpToxlswithHD"
        Me.MnuExpToxlswithHD.Size = New System.Drawing.Size(315, 24)
        Me.MnuExpToxlswithHD.Text = "Export to MS Excel with Headers"
        '
        'ExportToXmlToolStripMenuItem
        '
        Me.ExportToXmlToolStripMenuItem.Name = "ExportToXmlToolStripMenuItem"
        Me.ExportToXmlToolStripMenuItem.Size = New System.Drawing.Size(315, 24)
        Me.ExportToXmlToolStripMenuItem.Text = "Export to XML"
        '
        'ExportToCSVToolStripMenuItem
        '
        Me.ExportToCSVToolStripMenuItem.Name = "ExportToCSVToolStripMenuItem"
        Me.ExportToCSVToolStripMenuItem.Size = New System.Drawing.Size(315, 24)
        Me.ExportToCSVToolStripMenuItem.Text = "Export to CSV"
        '
        'ExportToPDFToolStripMenuItem
        '
        Me.ExportToPDFToolStripMenuItem.Name = "ExportToPDFToolStripMenuItem"
        Me.ExportToPDFToolStripMenuItem.Size = New System.Drawing.Size(315, 24)
        Me.ExportToPDFToolStripMenuItem.Text = "Export to PDF"
        '
        'ExportToHTMLToolStripMenuItem
        '
        Me.ExportToHTMLToolStripMenuItem.Name = "ExportToHTMLToolStripMenuItem"
        Me.ExportToHTMLToolStripMenuItem.Size = New System.Drawing.Size(315, 24)
        Me.ExportToHTMLToolStripMenuItem.Text = "Export to HTML"
        '
        'MainGrid_Sheet1
        '
        Me.MainGrid_Sheet1.Reset()
        Me.MainGrid_Sheet1.SheetName = "Sheet1"
        Me.MainGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.MainGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("AlmevikGridSkin", System.Drawing.SystemColors.Control, System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Silver, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Silver, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.CornflowerBlue, System.Drawing.Color.Empty, System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(240,Byte),Integer), CType(CType(240,Byte),Integer), CType(CType(240,Byte),Integer)), true, false, false, true, false, true, false, false, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        CType(Me.MainGrid_Sheet1.ColumnFooter.Columns.Default,FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.MainGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        CType(Me.MainGrid_Sheet1.ColumnFooter.Rows.Default,FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.MainGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        CType(Me.MainGrid_Sheet1.ColumnHeader.Columns.Default,FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Locked = false
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.ColumnHeader.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, System.Drawing.Color.Silver)
        CType(Me.MainGrid_Sheet1.ColumnHeader.Rows.Default,FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.ColumnHeader.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, System.Drawing.Color.Silver)
        Me.MainGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.MainGrid_Sheet1.DefaultStyle.Locked = false
        Me.MainGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        CType(Me.MainGrid_Sheet1.RowHeader.Columns.Default,FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Locked = false
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        CType(Me.MainGrid_Sheet1.RowHeader.Rows.Default,FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.RowHeader.Visible = false
        Me.MainGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.MainGrid_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.MainGrid_Sheet1.SheetCornerStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.SheetCornerStyle.Locked = false
        Me.MainGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.SheetCornerVerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, System.Drawing.Color.Silver)
        Me.MainGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.LightSlateGray
        Me.Panel5.Controls.Add(Me.lblTotClearFees1)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.lblTotTradeFees1)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(4, 412)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1004, 1)
        Me.Panel5.TabIndex = 5
        '
        'lblTotClearFees1
        '
        Me.lblTotClearFees1.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold)
        Me.lblTotClearFees1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblTotClearFees1.Location = New System.Drawing.Point(872, 12)
        Me.lblTotClearFees1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotClearFees1.Name = "lblTotClearFees1"
        Me.lblTotClearFees1.Size = New System.Drawing.Size(120, 18)
        Me.lblTotClearFees1.TabIndex = 7
        Me.lblTotClearFees1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label4.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label4.Location = New System.Drawing.Point(707, 12)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(146, 18)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Total Clearing Fees"
        '
        'lblTotTradeFees1
        '
        Me.lblTotTradeFees1.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold)
        Me.lblTotTradeFees1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblTotTradeFees1.Location = New System.Drawing.Point(575, 12)
        Me.lblTotTradeFees1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotTradeFees1.Name = "lblTotTradeFees1"
        Me.lblTotTradeFees1.Size = New System.Drawing.Size(120, 18)
        Me.lblTotTradeFees1.TabIndex = 5
        Me.lblTotTradeFees1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label7.Location = New System.Drawing.Point(411, 12)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(144, 18)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Total Trading Fees "
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.SubGrid)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(4, 412)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1004, 1)
        Me.Panel6.TabIndex = 6
        '
        'SubGrid
        '
        Me.SubGrid.AccessibleDescription = "SubGrid"
        Me.SubGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SubGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SubGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.SubGrid.Location = New System.Drawing.Point(0, 0)
        Me.SubGrid.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SubGrid.Name = "SubGrid"
        Me.SubGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SubGrid_Sheet1})
        Me.SubGrid.Size = New System.Drawing.Size(1004, 1)
        Me.SubGrid.TabIndex = 4
        Me.SubGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'SubGrid_Sheet1
        '
        Me.SubGrid_Sheet1.Reset()
        Me.SubGrid_Sheet1.SheetName = "Sheet1"
        Me.SubGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.SubGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("AlmevikGridSkin", System.Drawing.SystemColors.Control, System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Silver, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.Silver, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.CornflowerBlue, System.Drawing.Color.Empty, System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(240,Byte),Integer), CType(CType(240,Byte),Integer), CType(CType(240,Byte),Integer)), true, false, false, true, false, true, false, false, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        CType(Me.SubGrid_Sheet1.ColumnFooter.Columns.Default,FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.SubGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SubGrid_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        CType(Me.SubGrid_Sheet1.ColumnFooter.Rows.Default,FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.SubGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SubGrid_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        CType(Me.SubGrid_Sheet1.ColumnHeader.Columns.Default,FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SubGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.SubGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SubGrid_Sheet1.ColumnHeader.DefaultStyle.Locked = false
        Me.SubGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SubGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SubGrid_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SubGrid_Sheet1.ColumnHeader.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, System.Drawing.Color.Silver)
        CType(Me.SubGrid_Sheet1.ColumnHeader.Rows.Default,FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SubGrid_Sheet1.ColumnHeader.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, System.Drawing.Color.Silver)
        Me.SubGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.SubGrid_Sheet1.DefaultStyle.Locked = false
        Me.SubGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SubGrid_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        CType(Me.SubGrid_Sheet1.RowHeader.Columns.Default,FarPoint.Win.Spread.Column).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SubGrid_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.SubGrid_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SubGrid_Sheet1.RowHeader.DefaultStyle.Locked = false
        Me.SubGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SubGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.SubGrid_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        CType(Me.SubGrid_Sheet1.RowHeader.Rows.Default,FarPoint.Win.Spread.Row).VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SubGrid_Sheet1.RowHeader.Visible = false
        Me.SubGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.SubGrid_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.SubGrid_Sheet1.SheetCornerStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SubGrid_Sheet1.SheetCornerStyle.Locked = false
        Me.SubGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.SubGrid_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.SubGrid_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.SubGrid_Sheet1.SheetCornerVerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, System.Drawing.Color.Silver)
        Me.SubGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Panel1)
        Me.Panel7.Controls.Add(Me.lblReplyImage)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(4, 412)
        Me.Panel7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(1004, 28)
        Me.Panel7.TabIndex = 7
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Ivory
        Me.Panel1.Controls.Add(Me.lblReplyText)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(28, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(976, 28)
        Me.Panel1.TabIndex = 17
        '
        'lblReplyText
        '
        Me.lblReplyText.BackColor = System.Drawing.Color.Ivory
        Me.lblReplyText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblReplyText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblReplyText.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold)
        Me.lblReplyText.ForeColor = System.Drawing.Color.Blue
        Me.lblReplyText.Location = New System.Drawing.Point(0, 0)
        Me.lblReplyText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReplyText.Name = "lblReplyText"
        Me.lblReplyText.Size = New System.Drawing.Size(976, 28)
        Me.lblReplyText.TabIndex = 15
        Me.lblReplyText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReplyImage
        '
        Me.lblReplyImage.BackColor = System.Drawing.Color.Ivory
        Me.lblReplyImage.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblReplyImage.Image = CType(resources.GetObject("lblReplyImage.Image"),System.Drawing.Image)
        Me.lblReplyImage.Location = New System.Drawing.Point(0, 0)
        Me.lblReplyImage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReplyImage.Name = "lblReplyImage"
        Me.lblReplyImage.Size = New System.Drawing.Size(28, 28)
        Me.lblReplyImage.TabIndex = 16
        '
        'frmMemberTurnOver
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8!, 16!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1012, 444)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.KeyPreview = true
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = false
        Me.Name = "frmMemberTurnOver"
        Me.ShowInTaskbar = false
        Me.Text = "Member Turn Over"
        Me.TableLayoutPanel1.ResumeLayout(false)
        Me.Panel4.ResumeLayout(false)
        Me.Panel4.PerformLayout
        Me.Panel2.ResumeLayout(false)
        Me.FlowLayoutPanel1.ResumeLayout(false)
        Me.Panel3.ResumeLayout(false)
        CType(Me.MainGrid,System.ComponentModel.ISupportInitialize).EndInit
        Me.ContextMenuStrip1.ResumeLayout(false)
        CType(Me.MainGrid_Sheet1,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel5.ResumeLayout(false)
        Me.Panel5.PerformLayout
        Me.Panel6.ResumeLayout(false)
        CType(Me.SubGrid,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SubGrid_Sheet1,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel7.ResumeLayout(false)
        Me.Panel1.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Label5 As Label
    Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents MainGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblSearch As Label
    Friend WithEvents MainGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents btnmemSummary As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents lblTotClearFees As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblTotTradeFees As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btnRefresh As Button
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Panel7 As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblReplyImage As Label
    Friend WithEvents SubGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SubGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents lblReplyText As Label
    Friend WithEvents lblTotClearFees1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lblTotTradeFees1 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents MnuMark As ToolStripMenuItem
    Friend WithEvents MnuExpToxlswithHD As ToolStripMenuItem
    Friend WithEvents ExportToXmlToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportToCSVToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportToPDFToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportToHTMLToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents llGrouping As System.Windows.Forms.LinkLabel
    Friend WithEvents cbGroupingPolicy As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroupingPolicy As System.Windows.Forms.Label
End Class
