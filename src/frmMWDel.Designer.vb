<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMWDel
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
        Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ExpGrid = New FarPoint.Win.Spread.FpSpread()
        Me.ExpGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnConfirm = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblExpDet = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1.SuspendLayout()
        CType(Me.ExpGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExpGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ExpGrid)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 39)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(489, 225)
        Me.Panel1.TabIndex = 5
        '
        'ExpGrid
        '
        Me.ExpGrid.AccessibleDescription = "ExpGrid"
        Me.ExpGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExpGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpGrid.Location = New System.Drawing.Point(0, 0)
        Me.ExpGrid.Name = "ExpGrid"
        Me.ExpGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.ExpGrid_Sheet1})
        Me.ExpGrid.Size = New System.Drawing.Size(489, 225)
        Me.ExpGrid.TabIndex = 4
        TipAppearance1.BackColor = System.Drawing.SystemColors.Info
        TipAppearance1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.ExpGrid.TextTipAppearance = TipAppearance1
        '
        'ExpGrid_Sheet1
        '
        Me.ExpGrid_Sheet1.Reset()
        Me.ExpGrid_Sheet1.SheetName = "Sheet1"
        Me.ExpGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.ExpGrid_Sheet1.RowHeader.ColumnCount = 0
        Me.ExpGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("AlmevikGridSkin", System.Drawing.SystemColors.Control, System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Silver, FarPoint.Win.Spread.GridLines.Vertical, System.Drawing.Color.Silver, System.Drawing.Color.Empty, System.Drawing.Color.CornflowerBlue, System.Drawing.Color.Empty, System.Drawing.Color.White, System.Drawing.Color.FromArgb(240, 240, 240), True, True, True, True, True)
        Me.ExpGrid_Sheet1.AutoUpdateNotes = True
        Me.ExpGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.ExpGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ExpGrid_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.ExpGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.ExpGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.ExpGrid_Sheet1.DefaultStyle.Locked = False
        Me.ExpGrid_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.ExpGrid_Sheet1.RowHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
        Me.ExpGrid_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.ExpGrid_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ExpGrid_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.ExpGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.ExpGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.ExpGrid_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.ExpGrid_Sheet1.SheetCornerStyle.Locked = False
        Me.ExpGrid_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.ExpGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        '
        '
        '
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.LightSlateGray
        Me.Panel3.Controls.Add(Me.btnConfirm)
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 270)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(489, 38)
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
                Me.btnConfirm.Location = New System.Drawing.Point(330, 6)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(70, 26)
        Me.btnConfirm.TabIndex = 1
        Me.btnConfirm.Text = "&Delete"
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
                Me.btnCancel.Location = New System.Drawing.Point(406, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 26)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel2.Controls.Add(Me.lblExpDet)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(489, 30)
        Me.Panel2.TabIndex = 1
        '
        'lblExpDet
        '
        Me.lblExpDet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblExpDet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpDet.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblExpDet.Location = New System.Drawing.Point(0, 0)
        Me.lblExpDet.Name = "lblExpDet"
        Me.lblExpDet.Size = New System.Drawing.Size(489, 30)
        Me.lblExpDet.TabIndex = 17
        Me.lblExpDet.Text = " Select the Market Watch you wish to delete......."
        Me.lblExpDet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 44.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(495, 311)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'frmMWDel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(495, 311)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmMWDel"
        Me.ShowInTaskbar = False
        Me.Text = "Delete Market Watch"
        Me.Panel1.ResumeLayout(False)
        CType(Me.ExpGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExpGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ExpGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents ExpGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnConfirm As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblExpDet As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
