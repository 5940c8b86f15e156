<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMELMEVIA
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMELMEVIA))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblTrades_No = New System.Windows.Forms.Label()
        Me.lblErrorRect_No = New System.Windows.Forms.Label()
        Me.lblTrades = New System.Windows.Forms.Label()
        Me.lblErrorRect = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblCollStatus_NO = New System.Windows.Forms.Label()
        Me.lblMemberTO_NO = New System.Windows.Forms.Label()
        Me.lblMarginColl_NO = New System.Windows.Forms.Label()
        Me.lblMarketSummary_NO = New System.Windows.Forms.Label()
        Me.lblMemberOrders_NO = New System.Windows.Forms.Label()
        Me.lblGroupTrades_NO = New System.Windows.Forms.Label()
        Me.lblMemberTrades_NO = New System.Windows.Forms.Label()
        Me.lblTMTrades_NO = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Query = New System.Windows.Forms.Label()
        Me.btnQuery = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblCollStatus = New System.Windows.Forms.Label()
        Me.lblMemberTO = New System.Windows.Forms.Label()
        Me.lblMarginColl = New System.Windows.Forms.Label()
        Me.lblMarketSummary = New System.Windows.Forms.Label()
        Me.lblMemberOrders = New System.Windows.Forms.Label()
        Me.lblGroupTrades = New System.Windows.Forms.Label()
        Me.lblMemberTrades = New System.Windows.Forms.Label()
        Me.lblTMTrades = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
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
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(422, 353)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.SlateGray
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Controls.Add(Me.lblTrades_No)
        Me.Panel1.Controls.Add(Me.lblErrorRect_No)
        Me.Panel1.Controls.Add(Me.lblTrades)
        Me.Panel1.Controls.Add(Me.lblErrorRect)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.Label17)
        Me.Panel1.Controls.Add(Me.lblCollStatus_NO)
        Me.Panel1.Controls.Add(Me.lblMemberTO_NO)
        Me.Panel1.Controls.Add(Me.lblMarginColl_NO)
        Me.Panel1.Controls.Add(Me.lblMarketSummary_NO)
        Me.Panel1.Controls.Add(Me.lblMemberOrders_NO)
        Me.Panel1.Controls.Add(Me.lblGroupTrades_NO)
        Me.Panel1.Controls.Add(Me.lblMemberTrades_NO)
        Me.Panel1.Controls.Add(Me.lblTMTrades_NO)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Query)
        Me.Panel1.Controls.Add(Me.btnQuery)
        Me.Panel1.Controls.Add(Me.btnClose)
        Me.Panel1.Controls.Add(Me.lblCollStatus)
        Me.Panel1.Controls.Add(Me.lblMemberTO)
        Me.Panel1.Controls.Add(Me.lblMarginColl)
        Me.Panel1.Controls.Add(Me.lblMarketSummary)
        Me.Panel1.Controls.Add(Me.lblMemberOrders)
        Me.Panel1.Controls.Add(Me.lblGroupTrades)
        Me.Panel1.Controls.Add(Me.lblMemberTrades)
        Me.Panel1.Controls.Add(Me.lblTMTrades)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblHDFG)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(416, 322)
        Me.Panel1.TabIndex = 0
        '
        'lblTrades_No
        '
        Me.lblTrades_No.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblTrades_No.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrades_No.ForeColor = System.Drawing.Color.Black
        Me.lblTrades_No.Location = New System.Drawing.Point(358, 265)
        Me.lblTrades_No.Name = "lblTrades_No"
        Me.lblTrades_No.Size = New System.Drawing.Size(49, 13)
        Me.lblTrades_No.TabIndex = 78
        Me.lblTrades_No.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblErrorRect_No
        '
        Me.lblErrorRect_No.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblErrorRect_No.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrorRect_No.ForeColor = System.Drawing.Color.Black
        Me.lblErrorRect_No.Location = New System.Drawing.Point(358, 248)
        Me.lblErrorRect_No.Name = "lblErrorRect_No"
        Me.lblErrorRect_No.Size = New System.Drawing.Size(49, 13)
        Me.lblErrorRect_No.TabIndex = 77
        Me.lblErrorRect_No.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTrades
        '
        Me.lblTrades.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblTrades.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblTrades.Location = New System.Drawing.Point(220, 265)
        Me.lblTrades.Name = "lblTrades"
        Me.lblTrades.Size = New System.Drawing.Size(13, 13)
        Me.lblTrades.TabIndex = 76
        Me.lblTrades.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblErrorRect
        '
        Me.lblErrorRect.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblErrorRect.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblErrorRect.Location = New System.Drawing.Point(220, 248)
        Me.lblErrorRect.Name = "lblErrorRect"
        Me.lblErrorRect.Size = New System.Drawing.Size(13, 13)
        Me.lblErrorRect.TabIndex = 75
        Me.lblErrorRect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label16.Location = New System.Drawing.Point(9, 265)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(135, 17)
        Me.Label16.TabIndex = 74
        Me.Label16.Text = "Trades"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label17.Location = New System.Drawing.Point(9, 248)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(135, 17)
        Me.Label17.TabIndex = 73
        Me.Label17.Text = "Error Rectification"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCollStatus_NO
        '
        Me.lblCollStatus_NO.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblCollStatus_NO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCollStatus_NO.ForeColor = System.Drawing.Color.Black
        Me.lblCollStatus_NO.Location = New System.Drawing.Point(358, 231)
        Me.lblCollStatus_NO.Name = "lblCollStatus_NO"
        Me.lblCollStatus_NO.Size = New System.Drawing.Size(49, 13)
        Me.lblCollStatus_NO.TabIndex = 70
        Me.lblCollStatus_NO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMemberTO_NO
        '
        Me.lblMemberTO_NO.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMemberTO_NO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMemberTO_NO.ForeColor = System.Drawing.Color.Black
        Me.lblMemberTO_NO.Location = New System.Drawing.Point(358, 214)
        Me.lblMemberTO_NO.Name = "lblMemberTO_NO"
        Me.lblMemberTO_NO.Size = New System.Drawing.Size(49, 13)
        Me.lblMemberTO_NO.TabIndex = 69
        Me.lblMemberTO_NO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMarginColl_NO
        '
        Me.lblMarginColl_NO.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMarginColl_NO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMarginColl_NO.ForeColor = System.Drawing.Color.Black
        Me.lblMarginColl_NO.Location = New System.Drawing.Point(358, 197)
        Me.lblMarginColl_NO.Name = "lblMarginColl_NO"
        Me.lblMarginColl_NO.Size = New System.Drawing.Size(49, 13)
        Me.lblMarginColl_NO.TabIndex = 68
        Me.lblMarginColl_NO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMarketSummary_NO
        '
        Me.lblMarketSummary_NO.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMarketSummary_NO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMarketSummary_NO.ForeColor = System.Drawing.Color.Black
        Me.lblMarketSummary_NO.Location = New System.Drawing.Point(358, 180)
        Me.lblMarketSummary_NO.Name = "lblMarketSummary_NO"
        Me.lblMarketSummary_NO.Size = New System.Drawing.Size(49, 13)
        Me.lblMarketSummary_NO.TabIndex = 67
        Me.lblMarketSummary_NO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMemberOrders_NO
        '
        Me.lblMemberOrders_NO.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMemberOrders_NO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMemberOrders_NO.ForeColor = System.Drawing.Color.Black
        Me.lblMemberOrders_NO.Location = New System.Drawing.Point(358, 163)
        Me.lblMemberOrders_NO.Name = "lblMemberOrders_NO"
        Me.lblMemberOrders_NO.Size = New System.Drawing.Size(49, 13)
        Me.lblMemberOrders_NO.TabIndex = 66
        Me.lblMemberOrders_NO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGroupTrades_NO
        '
        Me.lblGroupTrades_NO.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblGroupTrades_NO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroupTrades_NO.ForeColor = System.Drawing.Color.Black
        Me.lblGroupTrades_NO.Location = New System.Drawing.Point(358, 146)
        Me.lblGroupTrades_NO.Name = "lblGroupTrades_NO"
        Me.lblGroupTrades_NO.Size = New System.Drawing.Size(49, 13)
        Me.lblGroupTrades_NO.TabIndex = 65
        Me.lblGroupTrades_NO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMemberTrades_NO
        '
        Me.lblMemberTrades_NO.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMemberTrades_NO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMemberTrades_NO.ForeColor = System.Drawing.Color.Black
        Me.lblMemberTrades_NO.Location = New System.Drawing.Point(358, 129)
        Me.lblMemberTrades_NO.Name = "lblMemberTrades_NO"
        Me.lblMemberTrades_NO.Size = New System.Drawing.Size(49, 13)
        Me.lblMemberTrades_NO.TabIndex = 64
        Me.lblMemberTrades_NO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTMTrades_NO
        '
        Me.lblTMTrades_NO.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblTMTrades_NO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTMTrades_NO.ForeColor = System.Drawing.Color.Black
        Me.lblTMTrades_NO.Location = New System.Drawing.Point(358, 112)
        Me.lblTMTrades_NO.Name = "lblTMTrades_NO"
        Me.lblTMTrades_NO.Size = New System.Drawing.Size(49, 13)
        Me.lblTMTrades_NO.TabIndex = 63
        Me.lblTMTrades_NO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Gold
        Me.Label10.Location = New System.Drawing.Point(272, 85)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(135, 17)
        Me.Label10.TabIndex = 62
        Me.Label10.Text = "NO. OF RECORDS"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Gold
        Me.Label9.Location = New System.Drawing.Point(165, 85)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(116, 17)
        Me.Label9.TabIndex = 61
        Me.Label9.Text = "STATUS"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Query
        '
        Me.Query.BackColor = System.Drawing.Color.Transparent
        Me.Query.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Query.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Query.ForeColor = System.Drawing.Color.Gold
        Me.Query.Location = New System.Drawing.Point(9, 85)
        Me.Query.Name = "Query"
        Me.Query.Size = New System.Drawing.Size(135, 17)
        Me.Query.TabIndex = 60
        Me.Query.Text = "QUERY"
        Me.Query.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnQuery
        '
        Me.btnQuery.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuery.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnQuery.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnQuery.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnQuery.Location = New System.Drawing.Point(241, 288)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(81, 25)
        Me.btnQuery.TabIndex = 59
        Me.btnQuery.Text = "&Query"
        Me.btnQuery.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(328, 288)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(81, 25)
        Me.btnClose.TabIndex = 58
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'lblCollStatus
        '
        Me.lblCollStatus.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblCollStatus.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblCollStatus.Location = New System.Drawing.Point(220, 231)
        Me.lblCollStatus.Name = "lblCollStatus"
        Me.lblCollStatus.Size = New System.Drawing.Size(13, 13)
        Me.lblCollStatus.TabIndex = 49
        Me.lblCollStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMemberTO
        '
        Me.lblMemberTO.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMemberTO.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblMemberTO.Location = New System.Drawing.Point(220, 214)
        Me.lblMemberTO.Name = "lblMemberTO"
        Me.lblMemberTO.Size = New System.Drawing.Size(13, 13)
        Me.lblMemberTO.TabIndex = 48
        Me.lblMemberTO.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMarginColl
        '
        Me.lblMarginColl.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMarginColl.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblMarginColl.Location = New System.Drawing.Point(220, 197)
        Me.lblMarginColl.Name = "lblMarginColl"
        Me.lblMarginColl.Size = New System.Drawing.Size(13, 13)
        Me.lblMarginColl.TabIndex = 47
        Me.lblMarginColl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMarketSummary
        '
        Me.lblMarketSummary.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMarketSummary.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblMarketSummary.Location = New System.Drawing.Point(220, 180)
        Me.lblMarketSummary.Name = "lblMarketSummary"
        Me.lblMarketSummary.Size = New System.Drawing.Size(13, 13)
        Me.lblMarketSummary.TabIndex = 46
        Me.lblMarketSummary.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMemberOrders
        '
        Me.lblMemberOrders.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMemberOrders.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblMemberOrders.Location = New System.Drawing.Point(220, 163)
        Me.lblMemberOrders.Name = "lblMemberOrders"
        Me.lblMemberOrders.Size = New System.Drawing.Size(13, 13)
        Me.lblMemberOrders.TabIndex = 45
        Me.lblMemberOrders.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGroupTrades
        '
        Me.lblGroupTrades.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblGroupTrades.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblGroupTrades.Location = New System.Drawing.Point(220, 146)
        Me.lblGroupTrades.Name = "lblGroupTrades"
        Me.lblGroupTrades.Size = New System.Drawing.Size(13, 13)
        Me.lblGroupTrades.TabIndex = 42
        Me.lblGroupTrades.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMemberTrades
        '
        Me.lblMemberTrades.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMemberTrades.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblMemberTrades.Location = New System.Drawing.Point(220, 129)
        Me.lblMemberTrades.Name = "lblMemberTrades"
        Me.lblMemberTrades.Size = New System.Drawing.Size(13, 13)
        Me.lblMemberTrades.TabIndex = 41
        Me.lblMemberTrades.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTMTrades
        '
        Me.lblTMTrades.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblTMTrades.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.lblTMTrades.ForeColor = System.Drawing.Color.Black
        Me.lblTMTrades.Location = New System.Drawing.Point(220, 112)
        Me.lblTMTrades.Name = "lblTMTrades"
        Me.lblTMTrades.Size = New System.Drawing.Size(13, 13)
        Me.lblTMTrades.TabIndex = 40
        Me.lblTMTrades.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Khaki
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 9)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(395, 64)
        Me.PictureBox1.TabIndex = 39
        Me.PictureBox1.TabStop = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label6.Location = New System.Drawing.Point(9, 197)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(176, 17)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Margin Collecting Report"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label7.Location = New System.Drawing.Point(9, 180)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(165, 17)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Market Summary"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label8.Location = New System.Drawing.Point(9, 163)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(135, 17)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Member's Order"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label4.Location = New System.Drawing.Point(9, 231)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(135, 17)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Collateral Status"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label3.Location = New System.Drawing.Point(9, 214)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(135, 17)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Member Turnover Report"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label2.Location = New System.Drawing.Point(9, 146)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 17)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Group Trades"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label1.Location = New System.Drawing.Point(9, 129)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(193, 17)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Member's Trades"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHDFG
        '
        Me.lblHDFG.BackColor = System.Drawing.Color.Transparent
        Me.lblHDFG.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblHDFG.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHDFG.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblHDFG.Location = New System.Drawing.Point(9, 112)
        Me.lblHDFG.Name = "lblHDFG"
        Me.lblHDFG.Size = New System.Drawing.Size(135, 17)
        Me.lblHDFG.TabIndex = 10
        Me.lblHDFG.Text = "TM's Trades"
        Me.lblHDFG.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblReplyText)
        Me.Panel2.Controls.Add(Me.lblReplyImage)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 331)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(416, 19)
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
        Me.lblReplyText.Size = New System.Drawing.Size(395, 19)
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
        'frmMELMEVIA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(422, 353)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMELMEVIA"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Single Query for All Flat Files"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblHDFG As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblGroupTrades As System.Windows.Forms.Label
    Friend WithEvents lblMemberTrades As System.Windows.Forms.Label
    Friend WithEvents lblTMTrades As System.Windows.Forms.Label
    Friend WithEvents lblCollStatus As System.Windows.Forms.Label
    Friend WithEvents lblMemberTO As System.Windows.Forms.Label
    Friend WithEvents lblMarginColl As System.Windows.Forms.Label
    Friend WithEvents lblMarketSummary As System.Windows.Forms.Label
    Friend WithEvents lblMemberOrders As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents Query As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblTMTrades_NO As System.Windows.Forms.Label
    Friend WithEvents lblCollStatus_NO As System.Windows.Forms.Label
    Friend WithEvents lblMemberTO_NO As System.Windows.Forms.Label
    Friend WithEvents lblMarginColl_NO As System.Windows.Forms.Label
    Friend WithEvents lblMarketSummary_NO As System.Windows.Forms.Label
    Friend WithEvents lblMemberOrders_NO As System.Windows.Forms.Label
    Friend WithEvents lblGroupTrades_NO As System.Windows.Forms.Label
    Friend WithEvents lblMemberTrades_NO As System.Windows.Forms.Label
    Friend WithEvents lblTrades_No As System.Windows.Forms.Label
    Friend WithEvents lblErrorRect_No As System.Windows.Forms.Label
    Friend WithEvents lblTrades As System.Windows.Forms.Label
    Friend WithEvents lblErrorRect As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
End Class
