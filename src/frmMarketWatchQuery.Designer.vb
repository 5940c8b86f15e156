<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMarketWatchQuery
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblReplyText = New System.Windows.Forms.Label()
        Me.lblReplyImage = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cmbContract = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnQuery = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.MainGrid = New FarPoint.Win.Spread.FpSpread()
        Me.MainGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(692, 200)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Ivory
        Me.Panel1.Controls.Add(Me.lblReplyText)
        Me.Panel1.Controls.Add(Me.lblReplyImage)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 178)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(686, 19)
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
        Me.lblReplyText.Size = New System.Drawing.Size(665, 19)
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
        Me.Panel2.Controls.Add(Me.cmbContract)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(686, 24)
        Me.Panel2.TabIndex = 1
        '
        'cmbContract
        '
        Me.cmbContract.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbContract.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbContract.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbContract.FormattingEnabled = True
        Me.cmbContract.Location = New System.Drawing.Point(76, 2)
        Me.cmbContract.Name = "cmbContract"
        Me.cmbContract.Size = New System.Drawing.Size(200, 21)
        Me.cmbContract.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 24)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Contract : "
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.LightSlateGray
        Me.Panel3.Controls.Add(Me.btnQuery)
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 138)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(686, 34)
        Me.Panel3.TabIndex = 2
        '
        'btnQuery
        '
        Me.btnQuery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuery.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnQuery.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.btnQuery.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnQuery.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnQuery.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btnQuery.Location = New System.Drawing.Point(544, 6)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(64, 22)
        Me.btnQuery.TabIndex = 1
        Me.btnQuery.Text = "&Query"
        Me.btnQuery.UseVisualStyleBackColor = True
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
        Me.btnCancel.Location = New System.Drawing.Point(614, 6)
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
        Me.MainGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.MainGrid.Location = New System.Drawing.Point(3, 33)
        Me.MainGrid.Name = "MainGrid"
        Me.MainGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.MainGrid_Sheet1})
        Me.MainGrid.Size = New System.Drawing.Size(686, 99)
        Me.MainGrid.TabIndex = 3
        Me.MainGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'MainGrid_Sheet1
        '
        Me.MainGrid_Sheet1.Reset()
        Me.MainGrid_Sheet1.SheetName = "Sheet1"
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.MainGrid_Sheet1.RowHeader.Visible = False
        Me.MainGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        '
        'frmMarketWatchQuery
        '
        Me.AcceptButton = Me.btnQuery
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(692, 200)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmMarketWatchQuery"
        Me.ShowInTaskbar = False
        Me.Text = "Market Watch Query"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmbContract As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents MainGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents MainGrid_Sheet1 As FarPoint.Win.Spread.SheetView
End Class
