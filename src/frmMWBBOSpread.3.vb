' Sets up a market picture window for a calendar spread series using FarPoint Spread grids: a
' five-row spread grid whose left and right halves mirror each other, a buy grid of bid and offer
' levels, and a sell grid set up by ConfSellGrid. When the form is shown, it finds the near and
' far legs of the selected series and the month gap between their expiries, and labels the panels
' from their names. It then configures the three grids before calling RefreshMWBBO, so cell types,
' sizes and hidden columns are in place before any data is written. Finally, gBBO_Spread_Absolute
' decides whether the plain % columns or the %AROI columns are shown. Closing the form clears the
' open flag held on MWFormRef.
Option Strict Off
Option Explicit On
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class frmMWBBOSpread
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the spread grid's formats, colours, headers and column visibility. Each
    ''' NumberCellType object is shared by every cell of the column it is assigned to.
    ''' </summary>
    Public Function ConfSpreadGrid()

        Dim txtHQty As New NumberCellType
        Dim txtHPrice As New NumberCellType
        Dim txtPercent As New NumberCellType
        Dim txtAROI As New NumberCellType
        Dim txtPerct As New NumberCellType
        Dim txtLQty As New NumberCellType
        Dim txtLPrice As New NumberCellType
        Dim txtLPerct As New NumberCellType
        Dim txtLAROI As New NumberCellType
        Dim txtAROIT As New NumberCellType

        Dim input_map As New InputMap

        ' Tab and Escape are mapped to SpreadActions.None while focus is inside the grid, so the
        ' grid takes no action on these keys.
        input_map = SpreadGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        input_map.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)
        input_map = SpreadGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        input_map.Put(New Keystroke(Keys.Escape, Keys.None), SpreadActions.None)

        ' Two decimals with a thousands separator and a cap of 999999999999.99. Despite the names,
        ' txtHQty formats the Avg. column 2 and txtLQty the Avg. column 7.
        txtHQty.DecimalPlaces = 2
        txtHQty.ShowSeparator = True
        txtHQty.MaximumValue = 999999999999.99

        txtLQty.DecimalPlaces = 2
        txtLQty.ShowSeparator = True
        txtLQty.MaximumValue = 999999999999.99

        ' Whole numbers up to 999999. These two objects end up on the Qty columns 3 and 6.
        txtHPrice.DecimalPlaces = 0
        txtHPrice.MaximumValue = 999999
        txtLPrice.DecimalPlaces = 0
        txtLPrice.MaximumValue = 999999

        txtPercent.DecimalPlaces = 2
        txtPercent.ShowSeparator = True
        txtPercent.MaximumValue = 999999999999.99
        txtLPerct.DecimalPlaces = 2
        txtLPerct.ShowSeparator = True
        txtLPerct.MaximumValue = 999999999999.99

        ' The AROI and percent types cap values at 99.99. Columns 0, 1 and 9 use them, while
        ' column 8 is given txtLPerct.
        txtAROI.DecimalPlaces = 2
        txtAROI.ShowSeparator = True
        txtAROI.MaximumValue = 99.99

        txtLAROI.DecimalPlaces = 2
        txtLAROI.ShowSeparator = True
        txtLAROI.MaximumValue = 99.99

        txtPerct.DecimalPlaces = 2
        txtPerct.ShowSeparator = True
        txtPerct.MaximumValue = 99.99

        txtAROIT.DecimalPlaces = 2
        txtAROIT.ShowSeparator = True
        txtAROIT.MaximumValue = 99.99

        SpreadGrid.Sheets(0).SelectionBackColor = Color.WhiteSmoke

        Dim RCount As Integer

        With SpreadGrid.Sheets(0)

            ' Rows 0 to 4 get a light grey background. Columns 0 to 4 (left half) get blue text
            ' and columns 5 to 9 (right half) get red text. Hidden columns 10 and 11 are not
            ' styled.
            For RCount = 0 To 4
                .Cells(RCount, 7).BackColor = Color.LightGray
                .Cells(RCount, 7).ForeColor = Color.Red
                .Cells(RCount, 6).BackColor = Color.LightGray
                .Cells(RCount, 6).ForeColor = Color.Red
                .Cells(RCount, 5).BackColor = Color.LightGray
                .Cells(RCount, 5).ForeColor = Color.Red
                .Cells(RCount, 8).BackColor = Color.LightGray
                .Cells(RCount, 8).ForeColor = Color.Red
                .Cells(RCount, 9).BackColor = Color.LightGray
                .Cells(RCount, 9).ForeColor = Color.Red

                .Cells(RCount, 4).BackColor = Color.LightGray
                .Cells(RCount, 4).ForeColor = Color.Blue
                .Cells(RCount, 3).BackColor = Color.LightGray
                .Cells(RCount, 3).ForeColor = Color.Blue
                .Cells(RCount, 2).BackColor = Color.LightGray
                .Cells(RCount, 2).ForeColor = Color.Blue
                .Cells(RCount, 0).BackColor = Color.LightGray
                .Cells(RCount, 0).ForeColor = Color.Blue
                .Cells(RCount, 1).BackColor = Color.LightGray
                .Cells(RCount, 1).ForeColor = Color.Blue

            Next

            ' The grid has twelve columns and five rows. Columns 0 to 4 and 5 to 9 are mirror
            ' images around the centre, so the two Price columns (4 and 5) sit side by side. From
            ' the centre outwards each half reads Price, Qty, Avg., %, %AROI.
            .ColumnHeader.RowCount = 1
            .ColumnCount = 12
            .RowCount = 5

            .ColumnHeader.Cells(0, 2).Text = "Avg."
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).Width = 60
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).CellType = txtHQty

            .ColumnHeader.Cells(0, 3).Text = "Qty"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(3).Width = 40
            .Columns(3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(3).CellType = txtHPrice

            .ColumnHeader.Cells(0, 4).Text = "Price"
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 4).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(4).Width = 60
            .Columns(4).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(4).CellType = txtPercent

            .ColumnHeader.Cells(0, 0).Text = "%"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 35
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).CellType = txtAROI

            .ColumnHeader.Cells(0, 1).Text = "%AROI"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).Width = 35
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).CellType = txtPerct
            ' %AROI starts hidden. frmMWBBO_Shown later swaps it with the % column according to
            ' gBBO_Spread_Absolute.
            .Columns(1).Visible = False

            .ColumnHeader.Cells(0, 7).Text = "Avg."
            .ColumnHeader.Cells(0, 7).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 7).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(7).Width = 60
            .Columns(7).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(7).CellType = txtLQty

            .ColumnHeader.Cells(0, 6).Text = "Qty"
            .ColumnHeader.Cells(0, 6).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 6).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(6).Width = 40
            .Columns(6).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(6).CellType = txtLPrice

            .ColumnHeader.Cells(0, 5).Text = "Price"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 5).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(5).Width = 60
            .Columns(5).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(5).CellType = txtLPerct

            .ColumnHeader.Cells(0, 8).Text = "%"
            .ColumnHeader.Cells(0, 8).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 8).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(8).Width = 35
            .Columns(8).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(8).CellType = txtLPerct

            .ColumnHeader.Cells(0, 9).Text = "%AROI"
            .ColumnHeader.Cells(0, 9).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 9).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(9).Width = 35
            .Columns(9).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(9).CellType = txtAROIT
            ' Column 9 mirrors column 1: it starts hidden and is toggled together with column 8 in
            ' frmMWBBO_Shown.
            .Columns(9).Visible = False

            ' Columns 10 and 11 get only a header text and are hidden. Nothing here ever shows
            ' them.
            .ColumnHeader.Cells(0, 10).Text = "Sell Act Qty"
            .Columns(10).Visible = False

            .ColumnHeader.Cells(0, 11).Text = "Buy Act Qty"
            .Columns(11).Visible = False

        End With

        ' The focus indicator is drawn with a thickness of 1.
        SpreadGrid.FocusRenderer = New FarPoint.Win.Spread.DefaultFocusIndicatorRenderer(1)

        ' SetGridRow runs last, after the row and column counts are set.
        SetGridRow(SpreadGrid, 0)

    End Function

    ''' <summary>
    ''' Configures the buy grid as four visible columns: bid quantity and price, then offer price
    ''' and quantity. Five rows and the same key suppression as the spread grid.
    ''' </summary>
    Public Function ConfbuyGrid()
        Dim txtQty As New NumberCellType
        Dim txtBPrice As New NumberCellType
        Dim txtSQty As New NumberCellType
        Dim txtSPrice As New NumberCellType

        Dim input_map As New InputMap

        ' As in ConfSpreadGrid, Tab and Escape do nothing while the grid has focus.
        input_map = BuyGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        input_map.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)
        input_map = BuyGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        input_map.Put(New Keystroke(Keys.Escape, Keys.None), SpreadActions.None)

        ' Prices use two decimals with a separator. Quantities are whole numbers capped at 999999,
        ' matching the Qty columns of the spread grid.
        txtBPrice.DecimalPlaces = 2
        txtBPrice.ShowSeparator = True
        txtBPrice.MaximumValue = 999999999999.99
        txtSPrice.DecimalPlaces = 2
        txtSPrice.ShowSeparator = True
        txtSPrice.MaximumValue = 999999999999.99
        txtQty.DecimalPlaces = 0
        txtQty.MaximumValue = 999999
        txtSQty.DecimalPlaces = 0
        txtSQty.MaximumValue = 999999

        Dim RCount As Integer


        With BuyGrid.Sheets(0)

            ' Only the four visible columns are painted white on red for rows 0 to 4. The hidden
            ' remaining-quantity columns keep default colours.
            For RCount = 0 To 4
                .Cells(RCount, 0).BackColor = Color.Red
                .Cells(RCount, 0).ForeColor = Color.White
                .Cells(RCount, 1).BackColor = Color.Red
                .Cells(RCount, 1).ForeColor = Color.White
                .Cells(RCount, 3).BackColor = Color.Red
                .Cells(RCount, 3).ForeColor = Color.White
                .Cells(RCount, 2).BackColor = Color.Red
                .Cells(RCount, 2).ForeColor = Color.White
            Next


            ' Six columns: 0 to 3 are visible, and 4 and 5 are hidden columns for remaining bid
            ' and offer quantity.
            .ColumnHeader.RowCount = 1
            .ColumnCount = 6
            .RowCount = 5

            .ColumnHeader.Cells(0, 0).Text = "Bid Qty"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 40
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).CellType = txtQty

            .ColumnHeader.Cells(0, 1).Text = "Bid Price"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).Width = 100
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).CellType = txtBPrice

            .ColumnHeader.Cells(0, 2).Text = "Offer Price"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).Width = 100
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).CellType = txtSPrice

            .ColumnHeader.Cells(0, 3).Text = "Offer Qty"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(3).Width = 40
            .Columns(3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(3).CellType = txtSQty

            .ColumnHeader.Cells(0, 4).Text = "Rem Bid Qty"
            .Columns(4).Visible = False

            .ColumnHeader.Cells(0, 5).Text = "Rem Offer Qty"
            .Columns(5).Visible = False

        End With

        ' As with the spread grid, SetGridRow is called after the sheet has its final size.
        SetGridRow(BuyGrid, 0)


    End Function

    ''' <summary>
    ''' Clears MWBBOSpreadFormOpenFlag so MWFormRef no longer records this window as open.
    ''' getFormPosition is the counterpart of setFormPosition in frmMWBBO_Load.
    ''' </summary>
    Private Sub frmMWBBO_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        MWFormRef.MWBBOSpreadFormOpenFlag = False

        getFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Escape closes the form only while QueryFlag is False. Both operands of And are plain values,
    ''' so evaluating both has no side effect.
    ''' </summary>
    Private Sub frmMWBBO_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode

        If (KeyCode = Keys.Escape And Not QueryFlag) Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Restores the window position before the first paint. It also sets the three symbol strings
    ''' for later use, before RefreshMWBBO runs in frmMWBBO_Shown.
    ''' </summary>
    Private Sub frmMWBBO_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        setFormPosition(Me)

        EqualSym = "◄►"
        DownSym = "▼"
        UpSym = "▲"

    End Sub
    ''' <summary>
    ''' Runs once the form is visible. It resolves the legs, sets the labels, configures all grids,
    ''' loads data through RefreshMWBBO, applies the view mode and focuses the spread grid, in that
    ''' order.
    ''' </summary>
    Private Sub frmMWBBO_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        Dim RecCnt As Integer
        Dim i As Integer
        Dim BuyExpdate As Date
        Dim FarExpDate As Date


        SpreadSeriesName = GetSeriesCode(SeriesId)

        ' Linear scan of SeriesArr, where the first entry whose SeriesId matches wins. The near
        ' leg becomes the Buy series and the far leg the Sell series. If nothing matches,
        ' BuySeriesId and SellSeriesId keep whatever values they already had.
        For RecCnt = 0 To SeriesArr.Length - 1

            If (SeriesArr(RecCnt).SeriesId = SeriesId) Then
                BuySeriesId = SeriesArr(RecCnt).NearSeriesId
                BuySeiresName = GetSeriesCode(BuySeriesId)
                SellSeriesId = SeriesArr(RecCnt).FarSeriesId
                SellSeriesName = GetSeriesCode(SellSeriesId)
                Exit For
            End If

        Next RecCnt

        ' When FindSeriesArrIndex returns -1, the expiry date stays at the default Date value.
        ' MthDiff then measures from or to that default.
        i = FindSeriesArrIndex(BuySeriesId)
        If Not (i = -1) Then BuyExpdate = Convert.ToDateTime(SeriesArr(i).SeriesExpDate)

        i = FindSeriesArrIndex(SellSeriesId)
        If Not (i = -1) Then FarExpDate = Convert.ToDateTime(SeriesArr(i).SeriesExpDate)

        ' DateDiff by month counts calendar month boundaries and ignores the day. For example,
        ' expiries of 25 January and 22 March give 2, and 31 January to 1 February gives 1.
        MthDiff = DateDiff(DateInterval.Month, BuyExpdate, FarExpDate)

        Me.Text = "Market Picture ( " & SpreadSeriesName & " )"

        ' The sell spread is described as selling the far series and buying the near one, and the
        ' buy spread as the reverse. The bid and offer labels name the leg each grid side belongs
        ' to.
        lblSellSeriesCode.Text = "Sell " & SellSeriesName & " - Buy " & BuySeiresName
        lblSellBids.Text = SellSeriesName & " Bids"
        lblSellOffers.Text = BuySeiresName & " Offers"
        lblBuySeriesCode.Text = "Buy " & SellSeriesName & " - Sell " & BuySeiresName
        lblBuyBids.Text = BuySeiresName & " Bids"
        lblBuyOffers.Text = SellSeriesName & " Offers"
        lblNearMonthSeries.Text = BuySeiresName
        lblSpreadSeries.Text = SpreadSeriesName
        lblFarMonthSeries.Text = SellSeriesName
        lblSellFarSidhaBadla.Text = "Bids"
        lblBuyFarUltaBadl.Text = "Offers"

        ' The grids must be configured before RefreshMWBBO, so values land in columns that already
        ' have their number formats and counts.
        ConfSellGrid()
        ConfSpreadGrid()
        ConfbuyGrid()

        RefreshMWBBO()

        ' Absolute mode shows the plain % columns 0 and 8 and hides %AROI columns 1 and 9. The
        ' other mode does the reverse. The two menu items are checked to match, so exactly one is
        ' ticked.
        If (gBBO_Spread_Absolute) Then
            Me.ViewAROIToolStripMenuItem.Checked = False
            Me.ViewAbsToolStripMenuItem.Checked = True

            With SpreadGrid.Sheets(0)

                .Columns(0).Visible = True
                .Columns(1).Visible = False
                .Columns(8).Visible = True
                .Columns(9).Visible = False

            End With

        Else
            Me.ViewAROIToolStripMenuItem.Checked = True
            Me.ViewAbsToolStripMenuItem.Checked = False

            With SpreadGrid.Sheets(0)

                .Columns(0).Visible = False
                .Columns(1).Visible = True
                .Columns(8).Visible = False
                .Columns(9).Visible = True

            End With

        End If

        ' Focus goes to the spread grid last, after it has been filled and its columns set.
        SpreadGrid.Focus()

    End Sub


End Class
