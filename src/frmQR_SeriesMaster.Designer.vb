<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQR_SeriesMaster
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
        Me.components = New System.ComponentModel.Container
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblReplyText = New System.Windows.Forms.Label
        Me.lblReplyImage = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.llGrouping = New System.Windows.Forms.LinkLabel
        Me.cbGroupingPolicy = New System.Windows.Forms.ComboBox
        Me.lblGroupingPolicy = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.BtnPrint = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.MainGrid = New FarPoint.Win.Spread.FpSpread
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuMark = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuExpToxlswithHD = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToXmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToHTMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MainGrid_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.MainGrid, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(900, 381)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Ivory
        Me.Panel1.Controls.Add(Me.lblReplyText)
        Me.Panel1.Controls.Add(Me.lblReplyImage)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 359)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(894, 19)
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
        Me.lblReplyText.Size = New System.Drawing.Size(673, 19)
        Me.lblReplyText.TabIndex = 14
        Me.lblReplyText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReplyImage
        '
        Me.lblReplyImage.BackColor = System.Drawing.Color.Ivory
        Me.lblReplyImage.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblReplyImage.Location = New System.Drawing.Point(0, 0)
        Me.lblReplyImage.Name = "lblReplyImage"
        Me.lblReplyImage.Size = New System.Drawing.Size(21, 19)
        Me.lblReplyImage.TabIndex = 13
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel2.Controls.Add(Me.FlowLayoutPanel1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(894, 24)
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
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(490, 0)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(1)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(404, 24)
        Me.FlowLayoutPanel1.TabIndex = 29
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
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.LightSlateGray
        Me.Panel3.Controls.Add(Me.BtnPrint)
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 319)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(894, 34)
        Me.Panel3.TabIndex = 2
        '
        'BtnPrint
        '
        Me.BtnPrint.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.BtnPrint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.BtnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnPrint.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPrint.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.BtnPrint.Location = New System.Drawing.Point(7, 6)
        Me.BtnPrint.Name = "BtnPrint"
        Me.BtnPrint.Size = New System.Drawing.Size(64, 22)
        Me.BtnPrint.TabIndex = 4
        Me.BtnPrint.Text = "&Print"
        Me.BtnPrint.UseVisualStyleBackColor = True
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
        Me.btnCancel.Location = New System.Drawing.Point(822, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 22)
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
        Me.MainGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.MainGrid.Location = New System.Drawing.Point(3, 33)
        Me.MainGrid.Name = "MainGrid"
        Me.MainGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.MainGrid_Sheet1})
        Me.MainGrid.Size = New System.Drawing.Size(894, 280)
        Me.MainGrid.TabIndex = 3
        Me.MainGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuMark, Me.MnuExpToxlswithHD, Me.ExportToXmlToolStripMenuItem, Me.ExportToCSVToolStripMenuItem, Me.ExportToHTMLToolStripMenuItem, Me.ExportToPDFToolStripMenuItem})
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
        'ExportToHTMLToolStripMenuItem
        '
        Me.ExportToHTMLToolStripMenuItem.Name = "ExportToHTMLToolStripMenuItem"
        Me.ExportToHTMLToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.ExportToHTMLToolStripMenuItem.Text = "Export to HTML"
        '
        'ExportToPDFToolStripMenuItem
        '
        Me.ExportToPDFToolStripMenuItem.Name = "ExportToPDFToolStripMenuItem"
        Me.ExportToPDFToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.ExportToPDFToolStripMenuItem.Text = "Export to PDF"
        '
        'MainGrid_Sheet1
        '
        Me.MainGrid_Sheet1.Reset()
        Me.MainGrid_Sheet1.SheetName = "Sheet1"
        Me.MainGrid_Sheet1.RowHeader.Visible = False
        Me.MainGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        '
        'frmQR_SeriesMaster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(900, 381)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmQR_SeriesMaster"
        Me.ShowInTaskbar = False
        Me.Text = "Contract Master"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents MainGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents MainGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MnuMark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuExpToxlswithHD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToXmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToHTMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToPDFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents llGrouping As System.Windows.Forms.LinkLabel
    Friend WithEvents cbGroupingPolicy As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroupingPolicy As System.Windows.Forms.Label
End Class
