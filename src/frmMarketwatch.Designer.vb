Partial Class frmMarketwatch
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMarketwatch))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuUnfreezeCols = New System.Windows.Forms.ToolStripMenuItem
        Me.cmbFrozenColumns = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeriesSel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuColorSel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuColumnSel = New System.Windows.Forms.ToolStripMenuItem
        Me.CustomSortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripComboBox2 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripComboBox3 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripComboBox4 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ApplySortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveSortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetAsDefToolStripMnuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.SaveSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.RestoreDefToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ApplySeriesSelectionToTickerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.MnuMark = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuExpToxlswithHD = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToXmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToHTMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RefereshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Level1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Level2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Level3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MainGrid_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.MainGrid = New FarPoint.Win.Spread.FpSpread
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.lblSearch = New System.Windows.Forms.Label
        Me.lblZoom = New System.Windows.Forms.LinkLabel
        Me.udZoomFactor = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.BCastFetchTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.udZoomFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUnfreezeCols, Me.ToolStripSeparator3, Me.ToolStripMenuItem2, Me.mnuSeriesSel, Me.mnuColorSel, Me.mnuColumnSel, Me.CustomSortToolStripMenuItem, Me.SetAsDefToolStripMnuItem, Me.ToolStripSeparator1, Me.SaveSettingsToolStripMenuItem, Me.ToolStripMenuItem3, Me.RestoreDefToolStripMenuItem, Me.ApplySeriesSelectionToTickerToolStripMenuItem, Me.ToolStripSeparator2, Me.MnuMark, Me.MnuExpToxlswithHD, Me.ExportToXmlToolStripMenuItem, Me.ExportToCSVToolStripMenuItem, Me.ExportToPDFToolStripMenuItem, Me.ExportToHTMLToolStripMenuItem, Me.PrintToolStripMenuItem, Me.RefereshToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowCheckMargin = True
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(274, 462)
        '
        'mnuUnfreezeCols
        '
        Me.mnuUnfreezeCols.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmbFrozenColumns})
        Me.mnuUnfreezeCols.Name = "mnuUnfreezeCols"
        Me.mnuUnfreezeCols.Size = New System.Drawing.Size(273, 22)
        Me.mnuUnfreezeCols.Text = "(Un)Freeze Panels"
        '
        'cmbFrozenColumns
        '
        Me.cmbFrozenColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFrozenColumns.Items.AddRange(New Object() {"Unfreeze", "One", "Two", "Three", "Four"})
        Me.cmbFrozenColumns.Name = "cmbFrozenColumns"
        Me.cmbFrozenColumns.Size = New System.Drawing.Size(121, 23)
        Me.cmbFrozenColumns.ToolTipText = "No. of Columns to Freeze"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(270, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(273, 22)
        Me.ToolStripMenuItem2.Text = "General Configuration...."
        '
        'mnuSeriesSel
        '
        Me.mnuSeriesSel.Name = "mnuSeriesSel"
        Me.mnuSeriesSel.Size = New System.Drawing.Size(273, 22)
        Me.mnuSeriesSel.Text = "Contract Selection...."
        '
        'mnuColorSel
        '
        Me.mnuColorSel.Name = "mnuColorSel"
        Me.mnuColorSel.Size = New System.Drawing.Size(273, 22)
        Me.mnuColorSel.Text = "Color Scheme Configuration...."
        '
        'mnuColumnSel
        '
        Me.mnuColumnSel.Name = "mnuColumnSel"
        Me.mnuColumnSel.Size = New System.Drawing.Size(273, 22)
        Me.mnuColumnSel.Text = "Columns Selection...."
        '
        'CustomSortToolStripMenuItem
        '
        Me.CustomSortToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox1, Me.ToolStripComboBox2, Me.ToolStripComboBox3, Me.ToolStripComboBox4, Me.ToolStripSeparator4, Me.ApplySortToolStripMenuItem, Me.RemoveSortToolStripMenuItem})
        Me.CustomSortToolStripMenuItem.Name = "CustomSortToolStripMenuItem"
        Me.CustomSortToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.CustomSortToolStripMenuItem.Text = "Custom Sort"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(121, 23)
        Me.ToolStripComboBox1.Sorted = True
        '
        'ToolStripComboBox2
        '
        Me.ToolStripComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox2.Name = "ToolStripComboBox2"
        Me.ToolStripComboBox2.Size = New System.Drawing.Size(121, 23)
        Me.ToolStripComboBox2.Sorted = True
        '
        'ToolStripComboBox3
        '
        Me.ToolStripComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox3.Name = "ToolStripComboBox3"
        Me.ToolStripComboBox3.Size = New System.Drawing.Size(121, 23)
        Me.ToolStripComboBox3.Sorted = True
        '
        'ToolStripComboBox4
        '
        Me.ToolStripComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox4.Name = "ToolStripComboBox4"
        Me.ToolStripComboBox4.Size = New System.Drawing.Size(121, 23)
        Me.ToolStripComboBox4.Sorted = True
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(178, 6)
        '
        'ApplySortToolStripMenuItem
        '
        Me.ApplySortToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplySortToolStripMenuItem.Name = "ApplySortToolStripMenuItem"
        Me.ApplySortToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.ApplySortToolStripMenuItem.Text = "Apply Sort"
        '
        'RemoveSortToolStripMenuItem
        '
        Me.RemoveSortToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveSortToolStripMenuItem.Name = "RemoveSortToolStripMenuItem"
        Me.RemoveSortToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.RemoveSortToolStripMenuItem.Text = "Remove Sort"
        '
        'SetAsDefToolStripMnuItem
        '
        Me.SetAsDefToolStripMnuItem.Name = "SetAsDefToolStripMnuItem"
        Me.SetAsDefToolStripMnuItem.Size = New System.Drawing.Size(273, 22)
        Me.SetAsDefToolStripMnuItem.Text = "Set as Default"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(270, 6)
        '
        'SaveSettingsToolStripMenuItem
        '
        Me.SaveSettingsToolStripMenuItem.Name = "SaveSettingsToolStripMenuItem"
        Me.SaveSettingsToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.SaveSettingsToolStripMenuItem.Text = "Save Configuration...."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(273, 22)
        Me.ToolStripMenuItem3.Text = "Save Configuration As...."
        '
        'RestoreDefToolStripMenuItem
        '
        Me.RestoreDefToolStripMenuItem.Name = "RestoreDefToolStripMenuItem"
        Me.RestoreDefToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.RestoreDefToolStripMenuItem.Text = "Restore Default Configuration....."
        '
        'ApplySeriesSelectionToTickerToolStripMenuItem
        '
        Me.ApplySeriesSelectionToTickerToolStripMenuItem.Name = "ApplySeriesSelectionToTickerToolStripMenuItem"
        Me.ApplySeriesSelectionToTickerToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.ApplySeriesSelectionToTickerToolStripMenuItem.Text = "Apply Contract Selection to ticker"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(270, 6)
        '
        'MnuMark
        '
        Me.MnuMark.Name = "MnuMark"
        Me.MnuMark.Size = New System.Drawing.Size(273, 22)
        Me.MnuMark.Text = "Export to MS Excel"
        '
        'MnuExpToxlswithHD
        '
        Me.MnuExpToxlswithHD.Name = "MnuExpToxlswithHD"
        Me.MnuExpToxlswithHD.Size = New System.Drawing.Size(273, 22)
        Me.MnuExpToxlswithHD.Text = "Export to MS Excel with Headers"
        '
        'ExportToXmlToolStripMenuItem
        '
        Me.ExportToXmlToolStripMenuItem.Name = "ExportToXmlToolStripMenuItem"
        Me.ExportToXmlToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.ExportToXmlToolStripMenuItem.Text = "Export to XML"
        '
        'ExportToCSVToolStripMenuItem
        '
        Me.ExportToCSVToolStripMenuItem.Name = "ExportToCSVToolStripMenuItem"
        Me.ExportToCSVToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.ExportToCSVToolStripMenuItem.Text = "Export to CSV"
        '
        'ExportToPDFToolStripMenuItem
        '
        Me.ExportToPDFToolStripMenuItem.Name = "ExportToPDFToolStripMenuItem"
        Me.ExportToPDFToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.ExportToPDFToolStripMenuItem.Text = "Export to PDF"
        '
        'ExportToHTMLToolStripMenuItem
        '
        Me.ExportToHTMLToolStripMenuItem.Name = "ExportToHTMLToolStripMenuItem"
        Me.ExportToHTMLToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.ExportToHTMLToolStripMenuItem.Text = "Export to HTML"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.PrintToolStripMenuItem.Text = "Print Market Watch"
        '
        'RefereshToolStripMenuItem
        '
        Me.RefereshToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Level1ToolStripMenuItem, Me.Level2ToolStripMenuItem, Me.Level3ToolStripMenuItem})
        Me.RefereshToolStripMenuItem.Name = "RefereshToolStripMenuItem"
        Me.RefereshToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.RefereshToolStripMenuItem.Text = "Referesh"
        Me.RefereshToolStripMenuItem.Visible = False
        '
        'Level1ToolStripMenuItem
        '
        Me.Level1ToolStripMenuItem.Name = "Level1ToolStripMenuItem"
        Me.Level1ToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.Level1ToolStripMenuItem.Text = "Level 1"
        '
        'Level2ToolStripMenuItem
        '
        Me.Level2ToolStripMenuItem.Name = "Level2ToolStripMenuItem"
        Me.Level2ToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.Level2ToolStripMenuItem.Text = "Level 2"
        '
        'Level3ToolStripMenuItem
        '
        Me.Level3ToolStripMenuItem.Name = "Level3ToolStripMenuItem"
        Me.Level3ToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.Level3ToolStripMenuItem.Text = "Level 3"
        '
        'MainGrid_Sheet1
        '
        Me.MainGrid_Sheet1.Reset()
        Me.MainGrid_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.MainGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.MainGrid_Sheet1.RowHeader.ColumnCount = 0
        Me.MainGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("MWGridSkin", System.Drawing.Color.Black, System.Drawing.Color.Black, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer)), FarPoint.Win.Spread.GridLines.Horizontal, System.Drawing.Color.Goldenrod, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Black, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(CType(CType(16, Byte), Integer), CType(CType(16, Byte), Integer), CType(CType(16, Byte), Integer)), True, False, False, True, False, True, False, False, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        Me.MainGrid_Sheet1.AlternatingRows.Get(0).ForeColor = System.Drawing.Color.WhiteSmoke
        Me.MainGrid_Sheet1.AlternatingRows.Get(1).ForeColor = System.Drawing.Color.WhiteSmoke
        CType(Me.MainGrid_Sheet1.ColumnFooter.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        Me.MainGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        CType(Me.MainGrid_Sheet1.ColumnFooter.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = CType(0, FarPoint.Win.VisualStyles)
        Me.MainGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        CType(Me.MainGrid_Sheet1.ColumnHeader.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Goldenrod
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        Me.MainGrid_Sheet1.ColumnHeader.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(CType(3, FarPoint.Win.Spread.GridLineType), System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer)))
        CType(Me.MainGrid_Sheet1.ColumnHeader.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        Me.MainGrid_Sheet1.ColumnHeader.VerticalGridLine = New FarPoint.Win.Spread.GridLine(CType(3, FarPoint.Win.Spread.GridLineType), System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer)))
        Me.MainGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.Black
        Me.MainGrid_Sheet1.DefaultStyle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainGrid_Sheet1.DefaultStyle.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.MainGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.MainGrid_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.SingleSelect
        CType(Me.MainGrid_Sheet1.RowHeader.Columns.Default, FarPoint.Win.Spread.Column).VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.Goldenrod
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        CType(Me.MainGrid_Sheet1.RowHeader.Rows.Default, FarPoint.Win.Spread.Row).VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        Me.MainGrid_Sheet1.RowHeader.Visible = False
        Me.MainGrid_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
        Me.MainGrid_Sheet1.SelectionStyle = FarPoint.Win.Spread.SelectionStyles.None
        Me.MainGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.MainGrid_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Goldenrod
        Me.MainGrid_Sheet1.SheetCornerStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.SheetCornerStyle.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        Me.MainGrid_Sheet1.SheetCornerVerticalGridLine = New FarPoint.Win.Spread.GridLine(CType(3, FarPoint.Win.Spread.GridLineType), System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer)))
        Me.MainGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'MainGrid
        '
        Me.MainGrid.AccessibleDescription = "MainGrid"
        Me.MainGrid.AllowRowMove = True
        Me.MainGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainGrid.ContextMenuStrip = Me.ContextMenuStrip1
        Me.MainGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainGrid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.MainGrid.Location = New System.Drawing.Point(3, 33)
        Me.MainGrid.Name = "MainGrid"
        Me.MainGrid.SelectionBlockOptions = CType((FarPoint.Win.Spread.SelectionBlockOptions.Columns Or FarPoint.Win.Spread.SelectionBlockOptions.Sheet), FarPoint.Win.Spread.SelectionBlockOptions)
        Me.MainGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.MainGrid_Sheet1})
        Me.MainGrid.Size = New System.Drawing.Size(1053, 458)
        Me.MainGrid.TabIndex = 3
        Me.MainGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel2.Controls.Add(Me.LinkLabel1)
        Me.Panel2.Controls.Add(Me.lblSearch)
        Me.Panel2.Controls.Add(Me.lblZoom)
        Me.Panel2.Controls.Add(Me.udZoomFactor)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1053, 24)
        Me.Panel2.TabIndex = 1
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.LinkLabel1.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabel1.LinkColor = System.Drawing.Color.WhiteSmoke
        Me.LinkLabel1.Location = New System.Drawing.Point(972, 0)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(76, 24)
        Me.LinkLabel1.TabIndex = 18
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Apply Filter"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSearch
        '
        Me.lblSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSearch.BackColor = System.Drawing.Color.Transparent
        Me.lblSearch.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearch.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblSearch.Location = New System.Drawing.Point(60, 2)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(254, 18)
        Me.lblSearch.TabIndex = 24
        Me.lblSearch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblZoom
        '
        Me.lblZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblZoom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZoom.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblZoom.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lblZoom.LinkColor = System.Drawing.Color.WhiteSmoke
        Me.lblZoom.Location = New System.Drawing.Point(859, 0)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(41, 24)
        Me.lblZoom.TabIndex = 26
        Me.lblZoom.TabStop = True
        Me.lblZoom.Text = "Zoom"
        Me.lblZoom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'udZoomFactor
        '
        Me.udZoomFactor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.udZoomFactor.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.udZoomFactor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.udZoomFactor.DecimalPlaces = 1
        Me.udZoomFactor.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.udZoomFactor.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.udZoomFactor.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.udZoomFactor.Location = New System.Drawing.Point(901, 5)
        Me.udZoomFactor.Maximum = New Decimal(New Integer() {40, 0, 0, 65536})
        Me.udZoomFactor.Minimum = New Decimal(New Integer() {2, 0, 0, 65536})
        Me.udZoomFactor.Name = "udZoomFactor"
        Me.udZoomFactor.Size = New System.Drawing.Size(49, 16)
        Me.udZoomFactor.TabIndex = 28
        Me.udZoomFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udZoomFactor.Value = New Decimal(New Integer() {10, 0, 0, 65536})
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
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.MainGrid, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1059, 494)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'frmMarketwatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1059, 494)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmMarketwatch"
        Me.ShowInTaskbar = False
        Me.Text = "Market Watch"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        CType(Me.udZoomFactor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
End Class
