' Declares the market watch form's controls (the spread grid, menus, zoom controls, broadcast
' timer and link labels) together with the per-window state fields the rest of the partial class
' shares. Fields marked WithEvents let handler methods in the class attach with Handles clauses.
' Construction runs field initializers, then InitializeComponent. Dispose releases the component
' container before the base form.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.Threading
Imports System.Drawing.Printing.PrintDocument
Imports System.IO.Compression

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMarketwatch
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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

    Private tmpTable As New DataTable
    Private tmpDataView As DataView
    ''' <summary>
    ''' VB array bounds are upper limits, so this allocates SeriesArr.Length + 1 by 33 by 3 slots,
    ''' the extra first row being the dummy index 0. SeriesArr must already be set when a form
    ''' instance is created, because field initializers run during construction.
    ''' </summary>
    Private SeriesIdArr(SeriesArr.Length, 32, 2) As Object  '/* (Index i=0 in array is dummy)
    ''' <summary>
    ''' Starts at -1, below any array index, so no entry counts as the last one until a real index
    ''' is stored.
    ''' </summary>
    Private LastSeriesIdArr As Integer = -1
    Private LastCol As Integer
    Private tmpMastCode As String
    Public SaveFrom As Form
    Private tmpAutoSortCl As Integer
    Private tmpZoomLevel As Integer
    Public DefFlag As Boolean = False
    Public TouchLineActFlag As Boolean = False
    Public BlankLineFlag As Boolean = False
    Public MarketWatchName As String
    Public MarketModiFlag As Boolean
    ''' <summary>
    ''' Declared with upper bound 30, so it holds 31 entries, indices 0 through 30. MyMWColArr below
    ''' has the same size.
    ''' </summary>
    Public ColorArr(30) As String
    Public LastValArr As New Hashtable
    Public LastSprValArr As New Hashtable
    Public SelectedSeriesId As Integer
    Private tmpChange As Boolean
    Private FormName As String = "Market Watch"
    Private NMCEDfltMsg As String = "Cannot Make changes to default Market Watch"
    Private tmpfrmOrd As frmOrder
    Private tmpfrmOrdSpread As frmOrderSpread
    Private ActiveFlag As Boolean = False
    Private MyMWColArr(30) As eMWColumn
    ''' <summary>
    ''' The single As Color clause types all four variables: the foreground and background colours
    ''' for odd and even rows.
    ''' </summary>
    Private GridDefFG_ODD, GridDefBG_ODD, GridDefFG_EVEN, GridDefBG_EVEN As Color

    Public MWBBOFormRef As frmMWBBO
    Public MWBBOFormOpenFlag As Boolean

    Public MWBBOSpreadFormRef As frmMWBBOSpread
    Public MWBBOSpreadFormOpenFlag As Boolean

    ''' <summary>
    ''' WithEvents with New creates one route object per form and lets this class handle its events
    ''' through Handles clauses. Assigning another instance moves those handlers to the new object.
    ''' </summary>
    Public WithEvents BCastRouteObj As New UMSRoute
    Public PostBCastFetchArr As New CirQueue(40000)

    Private MWRefreshTimer As Integer = 0    '//For Auto VB Watch Refresh
    Private CellClickFlag As Boolean = False
    ''' <summary>
    ''' Created per form instance while fields initialize, before InitializeComponent runs.
    ''' </summary>
    Private nFont As System.Drawing.Font = New Font("Arial", 8.25, FontStyle.Regular)

    ''' <summary>
    ''' The field initializers above have already run at this point, so the table, hashtables, queue
    ''' and font exist before the controls are built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components can be Nothing when the form owns no container-held items. When disposing is
        ' False the call comes from finalization, and managed objects are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Called in every case so the base form still releases its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub
End Class
