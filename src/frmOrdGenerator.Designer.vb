<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrdGenerator
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim EmptyBorder1 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim EmptyBorder2 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim EmptyBorder3 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Me.lblQty = New System.Windows.Forms.Label()
        Me.ipOrdQty = New FarPoint.Win.Input.FpInteger()
        Me.lblOrdType = New System.Windows.Forms.Label()
        Me.cmbOrdType = New System.Windows.Forms.ComboBox()
        Me.lblBuySell = New System.Windows.Forms.Label()
        Me.cmbBuySell = New System.Windows.Forms.ComboBox()
        Me.lblClientList = New System.Windows.Forms.Label()
        Me.txtClientList = New System.Windows.Forms.TextBox()
        Me.ipOrdInt = New FarPoint.Win.Input.FpInteger()
        Me.lblInterval = New System.Windows.Forms.Label()
        Me.lblNoOrd = New System.Windows.Forms.Label()
        Me.ipNoOrd = New FarPoint.Win.Input.FpInteger()
        Me.btnGen = New System.Windows.Forms.Button()
        Me.btnPushOrder = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.MainGrid = New FarPoint.Win.Spread.FpSpread()
        Me.MainGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblQty
        '
        Me.lblQty.Location = New System.Drawing.Point(26, 22)
        Me.lblQty.Name = "lblQty"
        Me.lblQty.Size = New System.Drawing.Size(108, 27)
        Me.lblQty.TabIndex = 0
        Me.lblQty.Text = "Quantity Max."
        Me.lblQty.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ipOrdQty
        '
        Me.ipOrdQty.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Right
        Me.ipOrdQty.AllowClipboardKeys = True
        Me.ipOrdQty.AutoHeight = False
        Me.ipOrdQty.Border = EmptyBorder1
        Me.ipOrdQty.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipOrdQty.ButtonWidth = 15
        Me.ipOrdQty.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.ContainsSelect
        Me.ipOrdQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdQty.Location = New System.Drawing.Point(140, 22)
        Me.ipOrdQty.MarginRight = 2
        Me.ipOrdQty.MarginTop = 3
        Me.ipOrdQty.MaxValue = 99999
        Me.ipOrdQty.MinValue = 10
        Me.ipOrdQty.Name = "ipOrdQty"
        Me.ipOrdQty.Size = New System.Drawing.Size(61, 27)
        Me.ipOrdQty.TabIndex = 57
        Me.ipOrdQty.Text = "10"
        '
        'lblOrdType
        '
        Me.lblOrdType.Location = New System.Drawing.Point(217, 22)
        Me.lblOrdType.Name = "lblOrdType"
        Me.lblOrdType.Size = New System.Drawing.Size(84, 27)
        Me.lblOrdType.TabIndex = 58
        Me.lblOrdType.Text = "Order Type"
        Me.lblOrdType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbOrdType
        '
        Me.cmbOrdType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrdType.FormattingEnabled = True
        Me.cmbOrdType.Items.AddRange(New Object() {"Limit", "Market", "Both"})
        Me.cmbOrdType.Location = New System.Drawing.Point(315, 22)
        Me.cmbOrdType.Name = "cmbOrdType"
        Me.cmbOrdType.Size = New System.Drawing.Size(121, 27)
        Me.cmbOrdType.TabIndex = 59
        '
        'lblBuySell
        '
        Me.lblBuySell.Location = New System.Drawing.Point(452, 22)
        Me.lblBuySell.Name = "lblBuySell"
        Me.lblBuySell.Size = New System.Drawing.Size(84, 27)
        Me.lblBuySell.TabIndex = 60
        Me.lblBuySell.Text = "Buy/Sell"
        Me.lblBuySell.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbBuySell
        '
        Me.cmbBuySell.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuySell.FormattingEnabled = True
        Me.cmbBuySell.Items.AddRange(New Object() {"Buy", "Sell", "Both"})
        Me.cmbBuySell.Location = New System.Drawing.Point(542, 22)
        Me.cmbBuySell.Name = "cmbBuySell"
        Me.cmbBuySell.Size = New System.Drawing.Size(121, 27)
        Me.cmbBuySell.TabIndex = 61
        '
        'lblClientList
        '
        Me.lblClientList.Location = New System.Drawing.Point(26, 59)
        Me.lblClientList.Name = "lblClientList"
        Me.lblClientList.Size = New System.Drawing.Size(108, 27)
        Me.lblClientList.TabIndex = 62
        Me.lblClientList.Text = "Client List"
        Me.lblClientList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtClientList
        '
        Me.txtClientList.Location = New System.Drawing.Point(140, 59)
        Me.txtClientList.Multiline = True
        Me.txtClientList.Name = "txtClientList"
        Me.txtClientList.Size = New System.Drawing.Size(1282, 27)
        Me.txtClientList.TabIndex = 63
        '
        'ipOrdInt
        '
        Me.ipOrdInt.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Right
        Me.ipOrdInt.AllowClipboardKeys = True
        Me.ipOrdInt.AutoHeight = False
        Me.ipOrdInt.Border = EmptyBorder2
        Me.ipOrdInt.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipOrdInt.ButtonWidth = 15
        Me.ipOrdInt.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.ContainsSelect
        Me.ipOrdInt.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdInt.Location = New System.Drawing.Point(791, 22)
        Me.ipOrdInt.MarginRight = 2
        Me.ipOrdInt.MarginTop = 3
        Me.ipOrdInt.MaxValue = 99999
        Me.ipOrdInt.MinValue = 10
        Me.ipOrdInt.Name = "ipOrdInt"
        Me.ipOrdInt.Size = New System.Drawing.Size(94, 27)
        Me.ipOrdInt.TabIndex = 65
        Me.ipOrdInt.Text = "10"
        '
        'lblInterval
        '
        Me.lblInterval.Location = New System.Drawing.Point(677, 22)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.Size = New System.Drawing.Size(108, 27)
        Me.lblInterval.TabIndex = 64
        Me.lblInterval.Text = "Interval (ms)"
        Me.lblInterval.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNoOrd
        '
        Me.lblNoOrd.Location = New System.Drawing.Point(901, 22)
        Me.lblNoOrd.Name = "lblNoOrd"
        Me.lblNoOrd.Size = New System.Drawing.Size(108, 27)
        Me.lblNoOrd.TabIndex = 66
        Me.lblNoOrd.Text = "No. of Orders"
        Me.lblNoOrd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ipNoOrd
        '
        Me.ipNoOrd.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Right
        Me.ipNoOrd.AllowClipboardKeys = True
        Me.ipNoOrd.AutoHeight = False
        Me.ipNoOrd.Border = EmptyBorder3
        Me.ipNoOrd.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipNoOrd.ButtonWidth = 15
        Me.ipNoOrd.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.ContainsSelect
        Me.ipNoOrd.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipNoOrd.Location = New System.Drawing.Point(1015, 22)
        Me.ipNoOrd.MarginRight = 2
        Me.ipNoOrd.MarginTop = 3
        Me.ipNoOrd.MaxValue = 99999
        Me.ipNoOrd.MinValue = 1
        Me.ipNoOrd.Name = "ipNoOrd"
        Me.ipNoOrd.Size = New System.Drawing.Size(94, 27)
        Me.ipNoOrd.TabIndex = 67
        Me.ipNoOrd.Text = "100"
        '
        'btnGen
        '
        Me.btnGen.Location = New System.Drawing.Point(26, 100)
        Me.btnGen.Name = "btnGen"
        Me.btnGen.Size = New System.Drawing.Size(111, 27)
        Me.btnGen.TabIndex = 68
        Me.btnGen.Text = "Generate"
        Me.btnGen.UseVisualStyleBackColor = True
        '
        'btnPushOrder
        '
        Me.btnPushOrder.Location = New System.Drawing.Point(146, 100)
        Me.btnPushOrder.Name = "btnPushOrder"
        Me.btnPushOrder.Size = New System.Drawing.Size(111, 27)
        Me.btnPushOrder.TabIndex = 69
        Me.btnPushOrder.Text = "Push Orders"
        Me.btnPushOrder.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(263, 100)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(111, 27)
        Me.btnStop.TabIndex = 70
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'MainGrid
        '
        Me.MainGrid.AccessibleDescription = "MainGrid"
        Me.MainGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.MainGrid.Location = New System.Drawing.Point(26, 143)
        Me.MainGrid.Name = "MainGrid"
        Me.MainGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.MainGrid_Sheet1})
        Me.MainGrid.Size = New System.Drawing.Size(1396, 644)
        Me.MainGrid.TabIndex = 71
        Me.MainGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'MainGrid_Sheet1
        '
        Me.MainGrid_Sheet1.Reset()
        Me.MainGrid_Sheet1.SheetName = "Sheet1"
        Me.MainGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.MainGrid_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("AlmevikGridSkin", System.Drawing.SystemColors.Control, System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Silver, FarPoint.Win.Spread.GridLines.Vertical, System.Drawing.Color.Silver, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.Empty, System.Drawing.Color.CornflowerBlue, System.Drawing.Color.Empty, System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer)), True, False, False, True, False, True, False, False, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        Me.MainGrid_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.MainGrid_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.MainGrid_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.ColumnHeader.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Lowered, System.Drawing.Color.Silver)
        Me.MainGrid_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.ColumnHeader.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Lowered, System.Drawing.Color.Silver)
        Me.MainGrid_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.MainGrid_Sheet1.DefaultStyle.Locked = False
        Me.MainGrid_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.MainGrid_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.Silver
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.RowHeader.Visible = False
        Me.MainGrid_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.MainGrid_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Silver
        Me.MainGrid_Sheet1.SheetCornerStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MainGrid_Sheet1.SheetCornerStyle.Locked = False
        Me.MainGrid_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.MainGrid_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.MainGrid_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.MainGrid_Sheet1.SheetCornerVerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Lowered, System.Drawing.Color.Silver)
        Me.MainGrid_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'frmOrdGenerator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1444, 811)
        Me.Controls.Add(Me.MainGrid)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnPushOrder)
        Me.Controls.Add(Me.btnGen)
        Me.Controls.Add(Me.ipNoOrd)
        Me.Controls.Add(Me.lblNoOrd)
        Me.Controls.Add(Me.ipOrdInt)
        Me.Controls.Add(Me.lblInterval)
        Me.Controls.Add(Me.txtClientList)
        Me.Controls.Add(Me.lblClientList)
        Me.Controls.Add(Me.cmbBuySell)
        Me.Controls.Add(Me.lblBuySell)
        Me.Controls.Add(Me.cmbOrdType)
        Me.Controls.Add(Me.lblOrdType)
        Me.Controls.Add(Me.ipOrdQty)
        Me.Controls.Add(Me.lblQty)
        Me.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmOrdGenerator"
        Me.Text = "Order Generator"
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblQty As System.Windows.Forms.Label
    Friend WithEvents ipOrdQty As FarPoint.Win.Input.FpInteger
    Friend WithEvents lblOrdType As System.Windows.Forms.Label
    Friend WithEvents cmbOrdType As System.Windows.Forms.ComboBox
    Friend WithEvents lblBuySell As System.Windows.Forms.Label
    Friend WithEvents cmbBuySell As System.Windows.Forms.ComboBox
    Friend WithEvents lblClientList As System.Windows.Forms.Label
    Friend WithEvents txtClientList As System.Windows.Forms.TextBox
    Friend WithEvents ipOrdInt As FarPoint.Win.Input.FpInteger
    Friend WithEvents lblInterval As System.Windows.Forms.Label
    Friend WithEvents lblNoOrd As System.Windows.Forms.Label
    Friend WithEvents ipNoOrd As FarPoint.Win.Input.FpInteger
    Friend WithEvents btnGen As System.Windows.Forms.Button
    Friend WithEvents btnPushOrder As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents MainGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents MainGrid_Sheet1 As FarPoint.Win.Spread.SheetView
End Class
