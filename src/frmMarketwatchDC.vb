' Declares the controls and per-instance state of a Windows Forms window built around a FarPoint
' Spread grid (MainGrid with sheet MainGrid_Sheet1), plus menu items, combo boxes, a zoom spinner
' and a timer. The constructor runs InitializeComponent, so the control fields are filled in only
' during construction. Field initializers such as the DataTable, the hashtables and the route
' object run earlier in that same New. Dispose releases the designer's component container and
' then hands off to the base Form.
Imports FarPoint.Win.Spread.CellType
Imports CellType = FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win
Imports System.Runtime.CompilerServices
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMarketwatchDC
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers bind to these controls through Handles clauses. Each field
    ''' stays Nothing until InitializeComponent assigns it, so no handler can reach a control before
    ''' the constructor has run.
    ''' </summary>
    Friend WithEvents MnuMark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToXmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents MainGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblZoom As System.Windows.Forms.LinkLabel
    Friend WithEvents udZoomFactor As System.Windows.Forms.NumericUpDown
    Friend WithEvents mnuSeriesSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuColorSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuColumnSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuExpToxlswithHD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnfreezeCols As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbFrozenColumns As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreDefToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetAsDefToolStripMnuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApplySeriesSelectionToTickerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomSortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripComboBox2 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripComboBox3 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ApplySortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveSortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BCastFetchTimer As System.Windows.Forms.Timer
    Friend WithEvents ToolStripComboBox4 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents RefereshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Level1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Level2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Level3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToPDFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToHTMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel

    ''' <summary>
    ''' tmpTable is created with the form, but tmpDataView starts as Nothing until some code builds
    ''' a view over a table.
    ''' </summary>
    Dim tmpTable As New DataTable
    Dim tmpDataView As DataView
    ''' <summary>
    ''' VB array bounds are upper indexes, not lengths. If Init.SeriesDCArr.Length were 5, this
    ''' array would be 6 by 22 by 3, which is one slot more than the source array in the first
    ''' dimension. The size is fixed when the form instance is created.
    ''' </summary>
    Dim SeriesIdArr(Init.SeriesDCArr.Length, 21, 2) As Object
    ''' <summary>
    ''' Starts at -1, which lies outside every valid index of SeriesIdArr.
    ''' </summary>
    Dim LastSeriesIdArr As Integer = -1
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Public SaveFrom As Form
    Dim tmpAutoSortCl As Integer
    Dim tmpZoomLevel As Integer
    Public DefFlag As Boolean = False
    Public TouchLineActFlag As Boolean = False
    Public BlankLineFlag As Boolean = False
    Public MarketWatchName As String
    Public MarketModiFlag As Boolean
    ''' <summary>
    ''' Both this array and MyMWDCColArr have 21 slots, indexed 0 through 20.
    ''' </summary>
    Public DCColorArr(0 To 20) As String
    Public LastValArr As New Hashtable
    Public LastSprValArr As New Hashtable
    Public SelectedSeriesId As Integer
    Private tmpChange As Boolean
    Private FormName As String = "Market Watch (DC)"
    Private NMCEDfltMsg As String = "Cannot Make changes to default Market Watch"
    Private tmpfrmOrd As frmOrderDC
    Private tmpfrmOrdSpread As frmOrderSpread
    Dim ActiveFlag As Boolean = False
    Dim MyMWDCColArr(0 To 20) As Init.eMWColumn
    ''' <summary>
    ''' These four colors start as Color.Empty, the default Drawing.Color value, until code assigns
    ''' them.
    ''' </summary>
    Dim GridDefFG_ODD As Drawing.Color
    Dim GridDefBG_ODD As Drawing.Color
    Dim GridDefFG_EVEN As Drawing.Color
    Dim GridDefBG_EVEN As Drawing.Color
    Public MWBBOFormRef As frmMWDCBBO
    Public MWBBOFormOpenFlag As Boolean
    Public MWBBOSpreadFormOpenFlag As Boolean
    ''' <summary>
    ''' Created together with the form. Because it is declared WithEvents, its events can be handled
    ''' directly on this form.
    ''' </summary>
    Public WithEvents BCastRouteObj As New UMSRoute
    ''' <summary>
    ''' Constructed with 40000 as its only argument, once for each form instance.
    ''' </summary>
    Public PostBCastFetchArr As New CirQueue(40000)
    Dim MWRefreshTimer As Integer = 0
    Dim CellClickFlag As Boolean = False
    ''' <summary>
    ''' A single Arial 8.25 regular font, created once for each form instance.
    ''' </summary>
    Dim nFont As New Drawing.Font("Arial", 8.25F, Drawing.FontStyle.Regular)

    ''' <summary>
    ''' InitializeComponent must run before any code touches the control fields.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, where managed objects must not
        ' be touched. The container is released only on an explicit Dispose, and only if it
        ' exists. MyBase.Dispose runs in both cases.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
