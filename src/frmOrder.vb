Imports FarPoint.Win

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmOrder

    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False on a call from the finalizer, when other managed objects may already
        ' be finalized, so the component container is released only on an explicit Dispose. The
        ' Nothing check covers a form whose container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths so the form's own window resources are released even
        ' when there is no container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Handles clauses bind to these WithEvents fields, so assigning a new control to one moves its
    ''' handlers to the new instance and detaches them from the old one.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panTradeHist As System.Windows.Forms.Panel
    Friend WithEvents lblNetPos As System.Windows.Forms.Label
    Friend WithEvents lblSellAvg As System.Windows.Forms.Label
    Friend WithEvents lblBuyAvg As System.Windows.Forms.Label
    Friend WithEvents lblTotSell As System.Windows.Forms.Label
    Friend WithEvents lblTotBuy As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbTranType As System.Windows.Forms.ComboBox
    Friend WithEvents ipClientCode As FarPoint.Win.Input.FpText
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents chkAlertSetting As System.Windows.Forms.CheckBox
    Friend WithEvents cmbOrdType As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnLimit As System.Windows.Forms.Button
    Friend WithEvents chkSubmit2Batch As System.Windows.Forms.CheckBox
    Friend WithEvents ipProtPrice As FarPoint.Win.Input.FpDouble
    Friend WithEvents lblTriggerPrice As System.Windows.Forms.Label
    Friend WithEvents ipNoDays As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbRetention As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbClientCode As System.Windows.Forms.ComboBox
    Friend WithEvents cmbClientType As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ipOrdPrice As FarPoint.Win.Input.FpDouble
    Friend WithEvents ipOrdQty As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbMaturity As System.Windows.Forms.ComboBox
    Friend WithEvents cmbProdType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAssetCode As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblSeriesName As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents sqSellPrice As System.Windows.Forms.Label
    Friend WithEvents sqBuyPrice As System.Windows.Forms.Label
    Friend WithEvents sqLTPrice As System.Windows.Forms.Label
    Friend WithEvents sqBuyQty As System.Windows.Forms.Label
    Friend WithEvents sqBPDiff As System.Windows.Forms.Label
    Friend WithEvents sqSellQty As System.Windows.Forms.Label
    Friend WithEvents sqSPDiff As System.Windows.Forms.Label
    Friend WithEvents sqBPTrend As System.Windows.Forms.Label
    Friend WithEvents sqSPTrend As System.Windows.Forms.Label
    Friend WithEvents sqLTPDiff As System.Windows.Forms.Label
    Friend WithEvents sqLTTrend As System.Windows.Forms.Label
    Friend WithEvents TLP As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents sqLTQty As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cmbOptionType As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cmbStrikePrice As System.Windows.Forms.ComboBox

#Region "Common Declarations"
    Public FormType As Char
    Public FillSeriesId As Integer
    Public FillQty As Integer
    Public FillPrice As Decimal

    Public ModiFormRef As frmPendingOrders      'used to refer the FormRef object of main form
    Public ModiFlag As Boolean                'used to tell wether the function called is for modification

    Public OrgQty As Integer
    Public OrderId As String

    Public frmMWW As frmMarketwatch
    Public frmBBO As frmMWBBO

    Public ExitFlag As Boolean
    Public ConfFlag As Boolean = False
    Private FindStr As String = ""

    Private SubmitErrCode As Integer

    Private EnterPressed As Boolean

    Public TickSize As Integer      'Used for MKT / MKTP Order entry form for Order Price Control
    Public BlnkPriceStr As String = "0.00"
    Public BlnkQtyStr As String = "0"
    Public CellClickFlag As Boolean
    Public IdxSeriesArr As Integer      'Display scrip in Window Title instead of Symbol and Stock Option Code
#End Region

    ''' <summary>
    ''' WithEvents fields stay Nothing until they are assigned, so any code added here that touches
    ''' the controls must come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
