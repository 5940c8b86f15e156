' Declares a Windows Forms dialog whose fields hold its controls and the state it shares with
' other code. The controls include spreadsheet grids, color and font dialogs, numeric up-down
' boxes, check boxes, context menus and buttons. Public fields carry values in and out: file
' details, export flags, data tables, a font, sort strings, a reference to a frmMarketwatchDC form
' and several Boolean options. The constructor only runs InitializeComponent, so every control
' field stays Nothing until that call returns.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmWMDCConfig
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is Friend WithEvents, so any handler in the class that uses a Handles
    ''' clause on it is attached when the field is assigned. It is detached again if the field is
    ''' set to another object or to Nothing.
    ''' </summary>
    Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnConfirm As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblExpDet As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ExpGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents ExpGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' The zoom and frozen-column values come from NumericUpDown controls, so they are Decimal
    ''' values clamped to each control's Minimum and Maximum.
    ''' </summary>
    Friend WithEvents udZoomFactor As System.Windows.Forms.NumericUpDown
    Friend WithEvents udFrozenCl As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' There are two separate ColorDialog fields, ColorDialog and ClDColor, so each keeps its own
    ''' last chosen color and custom colors.
    ''' </summary>
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents lblBackColor As System.Windows.Forms.Label
    Friend WithEvents lblForeColor As System.Windows.Forms.Label
    Friend WithEvents lblSRowBG As System.Windows.Forms.Label
    Friend WithEvents lblSRowFG As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents ChkBlnkLine As System.Windows.Forms.CheckBox
    Friend WithEvents ChkSetDef As System.Windows.Forms.CheckBox
    Friend WithEvents SeriesGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SeriesGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents NewSeriesGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents NewSeriesGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnFG As System.Windows.Forms.Button
    Friend WithEvents btnFont As System.Windows.Forms.Button
    Friend WithEvents btnSRBG As System.Windows.Forms.Button
    Friend WithEvents btnSRFG As System.Windows.Forms.Button
    Friend WithEvents btnBG As System.Windows.Forms.Button
    Friend WithEvents btnERBG As System.Windows.Forms.Button
    Friend WithEvents btnERFG As System.Windows.Forms.Button
    Friend WithEvents lblERBG As System.Windows.Forms.Label
    Friend WithEvents lblERowFG As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NewExpGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents NewExpGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents txtMWName As System.Windows.Forms.TextBox
    Friend WithEvents btnHBG As System.Windows.Forms.Button
    Friend WithEvents btnHFG As System.Windows.Forms.Button
    Friend WithEvents lblHBG As System.Windows.Forms.Label
    Friend WithEvents lblHDFG As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents cmbClUChange As System.Windows.Forms.ComboBox
    Friend WithEvents CmbCLUComp As System.Windows.Forms.ComboBox
    Friend WithEvents ClDColor As System.Windows.Forms.ColorDialog
    Friend WithEvents BtnCCLsFG As System.Windows.Forms.Button
    Friend WithEvents BtnCCGrBG As System.Windows.Forms.Button
    Friend WithEvents BtnCCGrFG As System.Windows.Forms.Button
    Friend WithEvents BtnCCSBG As System.Windows.Forms.Button
    Friend WithEvents BtnCCSFG As System.Windows.Forms.Button
    Friend WithEvents BtnCCLsBG As System.Windows.Forms.Button
    Friend WithEvents ColorGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents ColorGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents ChkTouchLine As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Three context menus are declared here. Copy and paste items sit on ContextMenuStrip1, mark
    ''' and unmark-all items on ContextMenuStrip2, and mark and unmark-all plus a clear item on
    ''' ContextMenuStrip3.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Mnucopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RViewer As System.Windows.Forms.RichTextBox
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MnuSrMarkAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSrUnMarkAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MnuClMarkAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuClUnMarkAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnSrUnmarkAll As System.Windows.Forms.Button
    Friend WithEvents btnSrMarkAll As System.Windows.Forms.Button
    Friend WithEvents btnclmUnMarkAll As System.Windows.Forms.Button
    Friend WithEvents btnclmMarkAll As System.Windows.Forms.Button
    Friend WithEvents Label10 As Label
    Friend WithEvents lblSearch As Label

    ''' <summary>
    ''' These public fields can be read or set by any code that holds a reference to the form,
    ''' before it is shown or after it closes. Booleans start False and strings without an
    ''' initializer start as Nothing.
    ''' </summary>
    Public SaveAS As Boolean
    Public FileName As String
    Public FilePath As String
    Public FileExt As String
    Public PassEntryName As String
    ''' <summary>
    ''' In VB.NET the trailing As Boolean applies to every name in the list, so all three flags are
    ''' Boolean, and the same holds for the multi-name lines below.
    ''' </summary>
    Public ExcelFlag, XMLFlag, ExcelWithHDFlag As Boolean
    Public tmpPassTbl, tmpPassColTbl As DataTable
    Public TmpFont As Font
    ''' <summary>
    ''' The four sort strings start as empty strings rather than Nothing, so string members such as
    ''' Length can be called on them before any assignment.
    ''' </summary>
    Public SortStr1 As String = ""
    Public SortStr2 As String = ""
    Public SortStr3 As String = ""
    Public SortStr4 As String = ""
    ''' <summary>
    ''' Starts as Nothing, so code that uses it must first check that a form reference has been
    ''' assigned.
    ''' </summary>
    Public tmpfrmMW As frmMarketwatchDC
    Public SetDef, Bline, TouchActSr As Boolean
    Public ModiFlag As Boolean

    ''' <summary>
    ''' Dim at class level makes these fields Private to the form. tmpCopy and tmpPaste start at 0
    ''' and cr starts as Nothing.
    ''' </summary>
    Dim FindStr As String = ""
    Dim s As String
    Dim cr As FarPoint.Win.Spread.Model.CellRange
    Dim tmpCopy, tmpPaste As Integer
    ''' <summary>
    ''' The explicit False matches the Boolean default, so the form starts in that state unless a
    ''' caller sets it.
    ''' </summary>
    Public isNewMW As Boolean = False

    ''' <summary>
    ''' Code added to this constructor that touches a control must come after InitializeComponent;
    ''' before it, the control fields are still Nothing and any access would throw
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
