' Declares a form with nested layout panels, three spreadsheet grids, buttons, a timer, a context
' menu of export items, a grouping combo box and a message bridge. It also holds per-instance data
' tables, data views and request/reply packet numbers for use by the form's other code. The
' constructor calls InitializeComponent first, which assigns the WithEvents control fields before
' they are used. Dispose releases the component container and then the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMTM
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles stay attached whenever one of these fields is
    ''' reassigned.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents MainGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents MainGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents MainGrid_Expiry As FarPoint.Win.Spread.FpSpread
    Friend WithEvents MainGrid_Expiry_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnDaily As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MnuMark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuExpToxlswithHD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToXmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToPDFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToHTMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents llGrouping As System.Windows.Forms.LinkLabel
    Friend WithEvents cbGroupingPolicy As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroupingPolicy As System.Windows.Forms.Label
    Friend WithEvents MsgBridge1 As MsgBridge
    ''' <summary>
    ''' Created by its field initializer, so it exists before the constructor body and
    ''' InitializeComponent run, and it is public for outside callers.
    ''' </summary>
    Public WithEvents UMSRouteObj As UMSRoute = New UMSRoute
    ''' <summary>
    ''' Each form instance gets its own empty tables; they are not shared between open copies of the
    ''' form.
    ''' </summary>
    Dim tmpTable As New DataTable
    Dim tblExport As New DataTable
    Dim tmpTable_Exp As New DataTable
    Dim tmpTable_DGT As New DataTable
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim FormName As String = "MTM"
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Set at declaration and not changed by the code shown here.
    ''' </summary>
    Dim PacketRequestId As Integer = 3058
    Dim PacketReplyId As Integer = 3558
    Dim CurrReq As Integer
    ''' <summary>
    ''' These views start as Nothing, unlike the tables, so they must be assigned before use.
    ''' </summary>
    Dim tmpDataView As DataView
    Dim tmpDataView_Exp As DataView

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' AndAlso skips components when it was never created, avoiding a null reference.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed whether or not disposing is true.
        MyBase.Dispose(disposing)
    End Sub
End Class
