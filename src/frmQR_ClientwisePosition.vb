' Declares the controls and per-instance state of a Windows Forms window built around FarPoint
' Spread grids, with context menus of export and square-off commands, buttons, two timers and a
' grouping-policy combo box. Fields holding tables, flags and identifiers are created when the
' instance is constructed. The constructor then calls InitializeComponent, so the WithEvents
' controls exist before any handler runs. Dispose releases the components container and then the
' base form.
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports System.Drawing.Printing
Imports FarPoint.Win.Spread.CellType
Imports VB = Microsoft.VisualBasic
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmQR_ClientwisePosition
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents MainGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents MainGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MnuMark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuExpToxlswithHD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToXmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents SpreadGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SpreadGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiCmsSFBestPrice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCmsSFMaxQty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportToMSExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToMSExcelWithHeadersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToXmlToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SquareOffOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnSquareOff As System.Windows.Forms.Button
    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents btnQrySel As System.Windows.Forms.Button
    Friend WithEvents SquareOffMaxQuantityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToPDFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToHTMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents llGrouping As System.Windows.Forms.LinkLabel
    Friend WithEvents cbGroupingPolicy As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroupingPolicy As System.Windows.Forms.Label

    ''' <summary>
    ''' Created by its field initializer before the constructor body runs, so it exists before
    ''' InitializeComponent. Being WithEvents, any Handles clauses bound to it stay attached while
    ''' this field holds the same object.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute()
    Public UpdateFlag As Boolean = False
    ''' <summary>
    ''' These tables start empty rather than Nothing, so code can add columns or rows without first
    ''' checking for Nothing.
    ''' </summary>
    Dim tmpTable As New DataTable
    Dim tblExport As New DataTable
    ''' <summary>
    ''' Unlike the tables above it, the view has no initializer and stays Nothing until it is
    ''' assigned.
    ''' </summary>
    Dim tmpDataView As DataView

    Dim tmpTableSpread As New DataTable
    Dim LastCol As Integer
    Private tmpMastCode As String
    Private FindStr As String = ""
    Private FormName As String = "Clientwise Position"

    Private tmpChange As Boolean

    Private ExitFlag As Boolean
    Private GridFillFlag As Boolean

    ''' <summary>
    ''' The request and reply identifiers are ordinary instance fields rather than constants, so
    ''' each form instance can hold its own values.
    ''' </summary>
    Private PacketRequestId As Integer = 3061
    Private PacketReplyId As Integer = 3561

    Private CurrReq As Integer
    Private DailyFlag As Boolean = False

    Private IdxSeriesArr As Integer

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents control field above is Nothing
    ''' until it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit dispose, because disposing is False
        ' on the finalizer path. The Nothing check covers a form whose designer code never created
        ' the container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether or not the guard above passed, so the form's own resources
        ' and child controls are still released.
        MyBase.Dispose(disposing)
    End Sub

End Class
