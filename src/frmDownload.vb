' Declares a Windows Forms window: its labels, panels, picture box, button and timer fields, three
' public fields other code can read and set, and a binding to the system Beep function. The
' constructor builds the controls through InitializeComponent, and the Dispose override releases
' the component container before handing off to the base form. Several imported namespaces have no
' use in the code here.
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports System.Threading
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDownload
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses on these fields receive the controls' events,
    ''' and assigning a new object to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblHDFG As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblPendSLOrd As System.Windows.Forms.Label
    Friend WithEvents lblPendInstOrd As System.Windows.Forms.Label
    Friend WithEvents lblPendOrd As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblBBO As System.Windows.Forms.Label
    Friend WithEvents lblGroups As System.Windows.Forms.Label
    Friend WithEvents lblNews As System.Windows.Forms.Label
    Friend WithEvents lblAdminSett As System.Windows.Forms.Label
    Friend WithEvents lblErrRect As System.Windows.Forms.Label
    Friend WithEvents lblSSD As System.Windows.Forms.Label
    Friend WithEvents lblTrades As System.Windows.Forms.Label
    Friend WithEvents lblRetSLOrd As Label
    Friend WithEvents lblRetInstOrd As Label
    Friend WithEvents lblRetOrd1 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents lblMOD As Label
    Friend WithEvents btnContinue As Button
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so handlers can touch these labels
    ''' directly but also block the form while they run.
    ''' </summary>
    Friend WithEvents BBOTimer As System.Windows.Forms.Timer
    Friend WithEvents lblSpot As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents lblAsset As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents lblContractList As Label
    Friend WithEvents lblContractListH As Label
    Friend WithEvents lblProdList As Label
    Friend WithEvents lblProdListH As Label
    Friend WithEvents lblRetOrd As Label
    Friend WithEvents lblRetOrderH As Label
    Friend WithEvents lblContractList_DC As Label
    Friend WithEvents lblContractListH_DC As Label
    Friend WithEvents lblRetOrd_DC As Label
    Friend WithEvents lblRetOrdH_DC As Label
    Friend WithEvents lblBBO_DC As Label
    Friend WithEvents lblBBOH_DC As Label
    Friend WithEvents lblTrades_DC As Label
    Friend WithEvents lblTradesH_DC As Label
    Friend WithEvents lblPendOrd_DC As Label
    Friend WithEvents lblPendOrdH_DC As Label

    ''' <summary>
    ''' Until assigned, these public fields hold default values: False, 0 and Nothing.
    ''' </summary>
    Public ExitFlag As Boolean

    Public CurrReq As Integer


    Public TickSign As String

    ''' <summary>
    ''' Calls the Windows Beep function, with frequency in hertz and duration in milliseconds; it
    ''' returns False on failure and does not return until the tone ends.
    ''' </summary>
    Public Declare Unicode Function aBeep Lib "KERNEL32.DLL" Alias "Beep" (ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Boolean

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, since each stays Nothing
    ''' until it is created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose frees the container (disposing True), and only if one was
        ' created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call releases the window handle and the child controls.
        MyBase.Dispose(disposing)
    End Sub

End Class
