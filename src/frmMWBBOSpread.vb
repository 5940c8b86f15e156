' Declares the designer-side half of a Windows Form that shows one market-watch series split into
' a buy leg, a sell leg and a spread. It holds the form's labels and panels, three FpSpread grids
' each paired with its SheetView plus a second set of three, and a two-item context menu. It also
' holds public fields a caller fills in, such as the series ids, the multiplier and a
' frmMarketwatch reference. The constructor builds the controls, and Dispose releases them through
' the components container.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMWBBOSpread
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, any handler bound to them with Handles is
    ''' attached when a control is assigned. Reassigning a field moves that handler to the new
    ''' control, and setting it to Nothing detaches it.
    ''' </summary>
    Friend WithEvents lblSellSeriesCode As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents lblNClosePrice As Label
    Friend WithEvents lblNChangeOver As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents lblNTrend As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Panel3 As Panel
    Friend WithEvents lblTrend As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblChangeOver As Label
    Friend WithEvents lblClosePrice As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Panel4 As Panel
    Friend WithEvents Label38 As Label
    Friend WithEvents Panel5 As Panel
    Friend WithEvents lblBuySeriesCode As Label
    Friend WithEvents Panel6 As Panel
    Friend WithEvents lblFTrend As Label
    Friend WithEvents Label65 As Label
    Friend WithEvents lblFChangeOver As Label
    Friend WithEvents lblFClosePrice As Label
    Friend WithEvents Label68 As Label
    Friend WithEvents Label69 As Label
    Friend WithEvents lblFarMonthSeries As Label
    Friend WithEvents lblSpreadSeries As Label
    Friend WithEvents lblNearMonthSeries As Label
    Friend WithEvents lblSellBids As Label
    Friend WithEvents lblSellOffers As Label
    Friend WithEvents lblBuyOffers As Label
    Friend WithEvents lblBuyBids As Label
    Friend WithEvents lblSellFarSidhaBadla As Label
    Friend WithEvents lblBuyFarUltaBadl As Label
    ''' <summary>
    ''' Each FpSpread grid is declared next to the SheetView it shows, and the pair is used
    ''' together; the same pattern repeats for BuyGrid, SpreadGrid and the three grids ending in 1.
    ''' </summary>
    Friend WithEvents SellGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SellGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents BuyGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents BuyGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents SpreadGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SpreadGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Panel7 As Panel
    Friend WithEvents SellGrid1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SellGrid1_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Panel8 As Panel
    Friend WithEvents SpreadGrid1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SpreadGrid1_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Panel9 As Panel
    Friend WithEvents BuyGrid1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents BuyGrid1_Sheet1 As FarPoint.Win.Spread.SheetView
    ''' <summary>
    ''' This menu holds the two ToolStripMenuItem fields declared after it, and their Click events
    ''' can be bound with Handles because they are declared WithEvents.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ViewAROIToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewAbsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents lblNLTP As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblLTP As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lblFLTP As Label
    Friend WithEvents Label8 As Label

    Public SeriesId As Integer                              'Conatins series id for which BBO window will open
    Public Multiplier As Integer                            'Conatins series multiplier
    Public MWFormRef As frmMarketwatch                      'Reference variable of the parent window that would be Marketwatch
    ''' <summary>
    ''' Starts as False until a caller changes it.
    ''' </summary>
    Public QueryFlag As Boolean = False


    Private EqualSym As String                              'Conatins equal symbol for trend column
    Private UpSym As String                                 'Conatins Up symbol for trend column
    Private DownSym As String                               'Conatins down symbol for trend column

    Public BuySeriesId As Integer                           'Conatins Buy Leg seriesID
    Private BuySeiresName As String                         'Conatins Buy Leg series name
    Public SellSeriesId As Integer                          'Conatins sell Leg seriesID
    Private SellSeriesName As String                        'Conatins sell Leg series name
    Private SpreadSeriesName As String                      'Conatins Spread series name
    ''' <summary>
    ''' Stores a reference to a frmOrderSpread form; it stays Nothing until code assigns it.
    ''' </summary>
    Private tmpfrmOrdSpread As frmOrderSpread
    ''' <summary>
    ''' Byte limits this value to 0 through 255, and assigning a value outside that range raises an
    ''' OverflowException.
    ''' </summary>
    Private MthDiff As Byte

    ''' <summary>
    ''' The constructor calls InitializeComponent before anything else, because every WithEvents
    ''' control field above is Nothing until that call creates it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is disposed only on an explicit Dispose, when disposing is
        ' True, and only if the container was created. On the finalizer path, with disposing
        ' False, managed objects are left alone.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        ' The base call runs in every case, so the form's own resources are released even when
        ' there is no components container.
        MyBase.Dispose(disposing)
    End Sub

End Class
