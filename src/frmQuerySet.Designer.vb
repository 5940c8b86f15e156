<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuerySet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQuerySet))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BtnNEWSLn = New System.Windows.Forms.Button()
        Me.BtnSPrice = New System.Windows.Forms.Button()
        Me.BtnAdminSet = New System.Windows.Forms.Button()
        Me.BtnERT = New System.Windows.Forms.Button()
        Me.BtnPOSXfer = New System.Windows.Forms.Button()
        Me.BtnTrade = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.BtnRetStkLsOrd = New System.Windows.Forms.Button()
        Me.BtnRetInstOrd = New System.Windows.Forms.Button()
        Me.BtnRetOrd = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.BtnPendStkLsOrd = New System.Windows.Forms.Button()
        Me.BtnPendInstOrd = New System.Windows.Forms.Button()
        Me.BtnPendOrd = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblHDFG = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblReplyText = New System.Windows.Forms.Label()
        Me.lblReplyImage = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 221.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(495, 246)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BtnNEWSLn)
        Me.Panel1.Controls.Add(Me.BtnSPrice)
        Me.Panel1.Controls.Add(Me.BtnAdminSet)
        Me.Panel1.Controls.Add(Me.BtnERT)
        Me.Panel1.Controls.Add(Me.BtnPOSXfer)
        Me.Panel1.Controls.Add(Me.BtnTrade)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.BtnRetStkLsOrd)
        Me.Panel1.Controls.Add(Me.BtnRetInstOrd)
        Me.Panel1.Controls.Add(Me.BtnRetOrd)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.BtnPendStkLsOrd)
        Me.Panel1.Controls.Add(Me.BtnPendInstOrd)
        Me.Panel1.Controls.Add(Me.BtnPendOrd)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblHDFG)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(489, 215)
        Me.Panel1.TabIndex = 0
        '
        'BtnNEWSLn
        '
        Me.BtnNEWSLn.FlatAppearance.BorderSize = 2
        Me.BtnNEWSLn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnNEWSLn.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnNEWSLn.ForeColor = System.Drawing.Color.Black
        Me.BtnNEWSLn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnNEWSLn.Location = New System.Drawing.Point(438, 177)
        Me.BtnNEWSLn.Name = "BtnNEWSLn"
        Me.BtnNEWSLn.Size = New System.Drawing.Size(27, 17)
        Me.BtnNEWSLn.TabIndex = 38
        Me.BtnNEWSLn.Text = "..."
        Me.BtnNEWSLn.UseVisualStyleBackColor = True
        '
        'BtnSPrice
        '
        Me.BtnSPrice.FlatAppearance.BorderSize = 2
        Me.BtnSPrice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnSPrice.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSPrice.ForeColor = System.Drawing.Color.Black
        Me.BtnSPrice.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSPrice.Location = New System.Drawing.Point(438, 145)
        Me.BtnSPrice.Name = "BtnSPrice"
        Me.BtnSPrice.Size = New System.Drawing.Size(27, 17)
        Me.BtnSPrice.TabIndex = 37
        Me.BtnSPrice.Text = "..."
        Me.BtnSPrice.UseVisualStyleBackColor = True
        '
        'BtnAdminSet
        '
        Me.BtnAdminSet.FlatAppearance.BorderSize = 2
        Me.BtnAdminSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnAdminSet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAdminSet.ForeColor = System.Drawing.Color.Black
        Me.BtnAdminSet.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAdminSet.Location = New System.Drawing.Point(438, 113)
        Me.BtnAdminSet.Name = "BtnAdminSet"
        Me.BtnAdminSet.Size = New System.Drawing.Size(27, 17)
        Me.BtnAdminSet.TabIndex = 36
        Me.BtnAdminSet.Text = "..."
        Me.BtnAdminSet.UseVisualStyleBackColor = True
        '
        'BtnERT
        '
        Me.BtnERT.FlatAppearance.BorderSize = 2
        Me.BtnERT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnERT.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnERT.ForeColor = System.Drawing.Color.Black
        Me.BtnERT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnERT.Location = New System.Drawing.Point(438, 81)
        Me.BtnERT.Name = "BtnERT"
        Me.BtnERT.Size = New System.Drawing.Size(27, 17)
        Me.BtnERT.TabIndex = 35
        Me.BtnERT.Text = "..."
        Me.BtnERT.UseVisualStyleBackColor = True
        '
        'BtnPOSXfer
        '
        Me.BtnPOSXfer.FlatAppearance.BorderSize = 2
        Me.BtnPOSXfer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnPOSXfer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPOSXfer.ForeColor = System.Drawing.Color.Black
        Me.BtnPOSXfer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPOSXfer.Location = New System.Drawing.Point(438, 49)
        Me.BtnPOSXfer.Name = "BtnPOSXfer"
        Me.BtnPOSXfer.Size = New System.Drawing.Size(27, 17)
        Me.BtnPOSXfer.TabIndex = 34
        Me.BtnPOSXfer.Text = "..."
        Me.BtnPOSXfer.UseVisualStyleBackColor = True
        '
        'BtnTrade
        '
        Me.BtnTrade.FlatAppearance.BorderSize = 2
        Me.BtnTrade.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnTrade.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnTrade.ForeColor = System.Drawing.Color.Black
        Me.BtnTrade.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnTrade.Location = New System.Drawing.Point(438, 17)
        Me.BtnTrade.Name = "BtnTrade"
        Me.BtnTrade.Size = New System.Drawing.Size(27, 17)
        Me.BtnTrade.TabIndex = 33
        Me.BtnTrade.Text = "..."
        Me.BtnTrade.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label9.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(271, 177)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(135, 17)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "News Head Line"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label10.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(271, 145)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(135, 17)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "Spot Price"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label11.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(271, 113)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(135, 17)
        Me.Label11.TabIndex = 30
        Me.Label11.Text = "Admin Settings"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnRetStkLsOrd
        '
        Me.BtnRetStkLsOrd.FlatAppearance.BorderSize = 2
        Me.BtnRetStkLsOrd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnRetStkLsOrd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnRetStkLsOrd.ForeColor = System.Drawing.Color.Black
        Me.BtnRetStkLsOrd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRetStkLsOrd.Location = New System.Drawing.Point(212, 177)
        Me.BtnRetStkLsOrd.Name = "BtnRetStkLsOrd"
        Me.BtnRetStkLsOrd.Size = New System.Drawing.Size(27, 17)
        Me.BtnRetStkLsOrd.TabIndex = 29
        Me.BtnRetStkLsOrd.Text = "..."
        Me.BtnRetStkLsOrd.UseVisualStyleBackColor = True
        '
        'BtnRetInstOrd
        '
        Me.BtnRetInstOrd.FlatAppearance.BorderSize = 2
        Me.BtnRetInstOrd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnRetInstOrd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnRetInstOrd.ForeColor = System.Drawing.Color.Black
        Me.BtnRetInstOrd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRetInstOrd.Location = New System.Drawing.Point(212, 145)
        Me.BtnRetInstOrd.Name = "BtnRetInstOrd"
        Me.BtnRetInstOrd.Size = New System.Drawing.Size(27, 17)
        Me.BtnRetInstOrd.TabIndex = 28
        Me.BtnRetInstOrd.Text = "..."
        Me.BtnRetInstOrd.UseVisualStyleBackColor = True
        '
        'BtnRetOrd
        '
        Me.BtnRetOrd.FlatAppearance.BorderSize = 2
        Me.BtnRetOrd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnRetOrd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnRetOrd.ForeColor = System.Drawing.Color.Black
        Me.BtnRetOrd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRetOrd.Location = New System.Drawing.Point(212, 113)
        Me.BtnRetOrd.Name = "BtnRetOrd"
        Me.BtnRetOrd.Size = New System.Drawing.Size(27, 17)
        Me.BtnRetOrd.TabIndex = 27
        Me.BtnRetOrd.Text = "..."
        Me.BtnRetOrd.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label6.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(18, 177)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(176, 17)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Returned Stock Loss Order"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label7.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(18, 145)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(193, 17)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Returned Institutional Order"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label8.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(18, 113)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(135, 17)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Returned Order"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnPendStkLsOrd
        '
        Me.BtnPendStkLsOrd.FlatAppearance.BorderSize = 2
        Me.BtnPendStkLsOrd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnPendStkLsOrd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPendStkLsOrd.ForeColor = System.Drawing.Color.Black
        Me.BtnPendStkLsOrd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPendStkLsOrd.Location = New System.Drawing.Point(212, 81)
        Me.BtnPendStkLsOrd.Name = "BtnPendStkLsOrd"
        Me.BtnPendStkLsOrd.Size = New System.Drawing.Size(27, 17)
        Me.BtnPendStkLsOrd.TabIndex = 23
        Me.BtnPendStkLsOrd.Text = "..."
        Me.BtnPendStkLsOrd.UseVisualStyleBackColor = True
        '
        'BtnPendInstOrd
        '
        Me.BtnPendInstOrd.FlatAppearance.BorderSize = 2
        Me.BtnPendInstOrd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnPendInstOrd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPendInstOrd.ForeColor = System.Drawing.Color.Black
        Me.BtnPendInstOrd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPendInstOrd.Location = New System.Drawing.Point(212, 49)
        Me.BtnPendInstOrd.Name = "BtnPendInstOrd"
        Me.BtnPendInstOrd.Size = New System.Drawing.Size(27, 17)
        Me.BtnPendInstOrd.TabIndex = 22
        Me.BtnPendInstOrd.Text = "..."
        Me.BtnPendInstOrd.UseVisualStyleBackColor = True
        '
        'BtnPendOrd
        '
        Me.BtnPendOrd.FlatAppearance.BorderSize = 2
        Me.BtnPendOrd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnPendOrd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPendOrd.ForeColor = System.Drawing.Color.Black
        Me.BtnPendOrd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPendOrd.Location = New System.Drawing.Point(212, 17)
        Me.BtnPendOrd.Name = "BtnPendOrd"
        Me.BtnPendOrd.Size = New System.Drawing.Size(27, 17)
        Me.BtnPendOrd.TabIndex = 21
        Me.BtnPendOrd.Text = "..."
        Me.BtnPendOrd.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label5.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(271, 81)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(135, 17)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Error Rectification"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label4.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(271, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(135, 17)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Position Transfer"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label3.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(271, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(135, 17)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Trade"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(18, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 17)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Pending Stock Loss Order"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(18, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(193, 17)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Pending Institutional Order"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHDFG
        '
        Me.lblHDFG.BackColor = System.Drawing.SystemColors.Control
        Me.lblHDFG.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblHDFG.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHDFG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHDFG.Location = New System.Drawing.Point(18, 17)
        Me.lblHDFG.Name = "lblHDFG"
        Me.lblHDFG.Size = New System.Drawing.Size(135, 17)
        Me.lblHDFG.TabIndex = 10
        Me.lblHDFG.Text = "Pending Order"
        Me.lblHDFG.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblReplyText)
        Me.Panel2.Controls.Add(Me.lblReplyImage)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 224)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(489, 19)
        Me.Panel2.TabIndex = 1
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
        Me.lblReplyText.Size = New System.Drawing.Size(468, 19)
        Me.lblReplyText.TabIndex = 16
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
        Me.lblReplyImage.TabIndex = 15
        '
        'frmQuerySet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(495, 246)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmQuerySet"
        Me.ShowInTaskbar = False
        Me.Text = "Query Settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblHDFG As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnPendStkLsOrd As System.Windows.Forms.Button
    Friend WithEvents BtnPendInstOrd As System.Windows.Forms.Button
    Friend WithEvents BtnPendOrd As System.Windows.Forms.Button
    Friend WithEvents BtnRetStkLsOrd As System.Windows.Forms.Button
    Friend WithEvents BtnRetInstOrd As System.Windows.Forms.Button
    Friend WithEvents BtnRetOrd As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents BtnNEWSLn As System.Windows.Forms.Button
    Friend WithEvents BtnSPrice As System.Windows.Forms.Button
    Friend WithEvents BtnAdminSet As System.Windows.Forms.Button
    Friend WithEvents BtnERT As System.Windows.Forms.Button
    Friend WithEvents BtnPOSXfer As System.Windows.Forms.Button
    Friend WithEvents BtnTrade As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
End Class
