' Declares part of a Windows Forms form class, Start. It holds a shared start time, private state
' fields and designer-declared menu items, a timer and two message bridge objects. It also maps a
' Win32 sound call to a managed method.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Net.Sockets
Imports System.Security.Cryptography

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so one value serves every instance of Start and can be read without an instance;
    ''' nothing here assigns it.
    ''' </summary>
    Public Shared ALOStartTime As Date
    Private tabresized As Boolean

#Region "Variable Decleration"

    ''' <summary>
    ''' These fields are visible to every part of the partial class Start. None is initialized here,
    ''' so they start at 0, False or Nothing.
    ''' </summary>
    Private RpLenght As Integer
    Private OutStr As String
    Private intCurrentChar As Integer
    Private SpotUpdtFlag As Boolean
    Private SpotUpdtCount As Integer

#End Region

#Region "Controls"
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so handlers can attach through Handles clauses; assigning a new object
    ''' to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents MarketWatchQueryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrServerTime As System.Windows.Forms.Timer
    Friend WithEvents MsgBridge1 As SELDAREX.MsgBridge
    Friend WithEvents MsgBridge2 As SELDAREX.MsgBridge
    Friend WithEvents ClientCodeModificationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BroadcastTestingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OrderGenratorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarginUtilizationMTMToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeliveryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButtonDC As ToolStripDropDownButton
    Friend WithEvents ToolStripSeparator28 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents DCOrderBookPendingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DCOrderBookReturnedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DCTradeBookToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ClientwisePositionToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents DailyMTMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
#End Region

    ''' <summary>
    ''' Binds aBeep to the kernel32 Beep function, with frequency in hertz and duration in
    ''' milliseconds. The call blocks the calling thread until the tone ends and returns False on
    ''' failure.
    ''' </summary>
    Public Declare Unicode Function aBeep Lib "KERNEL32.DLL" Alias "Beep" (ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Boolean

End Class
