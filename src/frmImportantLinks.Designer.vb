<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportantLinks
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportantLinks))
        Me.wbImportantLink = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'wbImportantLink
        '
        Me.wbImportantLink.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbImportantLink.Location = New System.Drawing.Point(0, 0)
        Me.wbImportantLink.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbImportantLink.Name = "wbImportantLink"
        Me.wbImportantLink.Size = New System.Drawing.Size(292, 266)
        Me.wbImportantLink.TabIndex = 0
        '
        'frmImportantLinks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.wbImportantLink)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmImportantLinks"
        Me.Text = "Important Links"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wbImportantLink As System.Windows.Forms.WebBrowser
End Class
