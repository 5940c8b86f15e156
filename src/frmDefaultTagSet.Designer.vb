<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDefaultTagSet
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbProduction = New System.Windows.Forms.RadioButton()
        Me.rbTest = New System.Windows.Forms.RadioButton()
        Me.MainGrid = New FarPoint.Win.Spread.FpSpread()
        Me.MainGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbProduction)
        Me.GroupBox1.Controls.Add(Me.rbTest)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(624, 44)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Environment"
        '
        'rbProduction
        '
        Me.rbProduction.Location = New System.Drawing.Point(12, 16)
        Me.rbProduction.Name = "rbProduction"
        Me.rbProduction.Size = New System.Drawing.Size(150, 22)
        Me.rbProduction.TabIndex = 0
        Me.rbProduction.Text = "&Production Server"
        '
        'rbTest
        '
        Me.rbTest.Location = New System.Drawing.Point(180, 16)
        Me.rbTest.Name = "rbTest"
        Me.rbTest.Size = New System.Drawing.Size(150, 22)
        Me.rbTest.TabIndex = 1
        Me.rbTest.Text = "&Test Server"
        '
        'MainGrid
        '
        Me.MainGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainGrid.Location = New System.Drawing.Point(8, 56)
        Me.MainGrid.Name = "MainGrid"
        Me.MainGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.MainGrid_Sheet1})
        Me.MainGrid.Size = New System.Drawing.Size(624, 300)
        Me.MainGrid.TabIndex = 1
        '
        'MainGrid_Sheet1
        '
        Me.MainGrid_Sheet1.Reset()
        Me.MainGrid_Sheet1.SheetName = "Sheet1"
        Me.MainGrid_Sheet1.RowHeader.ColumnCount = 0
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.btnSave.Location = New System.Drawing.Point(452, 364)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(86, 27)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Black
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(546, 364)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(86, 27)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'frmDefaultTagSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Beige
        Me.ClientSize = New System.Drawing.Size(640, 399)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.MainGrid)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmDefaultTagSet"
        Me.Text = "System Settings"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbProduction As System.Windows.Forms.RadioButton
    Friend WithEvents rbTest As System.Windows.Forms.RadioButton
    Friend WithEvents MainGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents MainGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
