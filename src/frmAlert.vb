' Edits the alert and preference settings and saves them in two stores. Checkboxes and option
' buttons are packed into comma-separated Y/N strings and written through
' Utility.AlertMainSettingsClass. A per-product grid of alert thresholds is written through
' Utility.AlertSettingsGrid. On load the grid is built, filled with product codes from ProdArr and
' sorted, and only then are the saved settings read back, because grid records are matched to rows
' by product name. The read methods set ModiFlag and GridModiflag when saved data exists, and
' Confirm uses them to choose between adding and updating before it reloads AlertSetArr and closes
' the form.
Imports System.ComponentModel
Public Class frmAlert

#Region "   Alert Main Grid Column enumeration..."

    ''' <summary>
    ''' Member values are the grid's column indexes (ProductName = 0 through PriceM = 11). Each
    ''' threshold column directly follows its check column, so check index + 1 is the value index
    ''' (chkLTPL = 2, LTPL = 3). ReadAlertGridFile and MakeAlertGridSetting use the literal indexes
    ''' 0 to 11 rather than these names, so reordering members means updating those literals too.
    ''' </summary>
    Public Enum cMainGrid As Integer
        ProductName = 0
        DispAlert
        chkLTPL
        LTPL
        chkLTPM
        LTPM
        chkQty
        QtyM
        chkVal
        ValM
        chkPrice
        PriceM

        TotCols         ' Indicates the total Columns in the Main Grid
    End Enum
    ''' <summary>
    ''' Header and column back colours. They alternate Goldenrod and Cornsilk in pairs, so each
    ''' narrow check column shares the colour of the value column it controls.
    ''' </summary>
    Dim ProductName_Colur As Color = Color.Goldenrod
    Dim DispAlert_Colur As Color = Color.Cornsilk
    Dim chkLTPL_Colur As Color = Color.Goldenrod
    Dim LTPL_Colur As Color = Color.Goldenrod
    Dim chkLTPM_Colur As Color = Color.Cornsilk
    Dim LTPM_Colur As Color = Color.Cornsilk
    Dim chkQty_Colur As Color = Color.Goldenrod
    Dim QtyM_Colur As Color = Color.Goldenrod
    Dim chkVal_Colur As Color = Color.Cornsilk
    Dim ValM_Colur As Color = Color.Cornsilk
    Dim chkPrice_Colur As Color = Color.Goldenrod
    Dim PriceM_Colur As Color = Color.Goldenrod

#End Region

#Region "   Variable Area..."

    ''' <summary>
    ''' Set True by ReadAlertMainFile only when a saved main record is found. MakeAlertXMLFile then
    ''' calls SetElement instead of AddElement.
    ''' </summary>
    Dim ModiFlag As Boolean
    ''' <summary>
    ''' Set True by ReadAlertGridFile when any saved grid record exists. It switches every row in
    ''' MakeAlertGridSetting from AddElement to SetElement.
    ''' </summary>
    Dim GridModiflag As Boolean

#End Region

#Region "   Buttons Area..."

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing raises FormClosing, so the form position is handled there for every exit path,
        ' including Confirm, which ends by calling this handler.
        Me.Close()
    End Sub

#End Region

#Region "   Form Events Area..."

    Private Sub frmAlert_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Pairs with Utility.setFormPosition in Load and runs on every close.
        Utility.getFormPosition(Me)
    End Sub

    ''' <summary>
    ''' The order matters. Columns must exist before fillProdNameINGrid writes column 0. The client
    ''' code list must be built before ReadAlertMainFile can overwrite it. ReadAlertGridFile runs
    ''' last because it looks up the product names already placed in the rows.
    ''' </summary>
    Private Sub frmAlert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Utility.setFormPosition(Me)
        SetColor()

        ConfMainGrid()
        fillProdNameINGrid()
        ' Sorts ascending on the product name column. Saved grid settings are matched by row text
        ' rather than row index, so sorting does not disturb the lookup.
        MainGrid.Sheets(0).AutoSortColumn(0, True)

        cmbClientType.SelectedIndex = 0
        ' Setting SelectedIndex does not raise LostFocus, so the handler is called directly to
        ' fill cmbClientCode with the default "OWN" entry.
        cmbClientType_LostFocus(cmbClientType, New System.EventArgs())

        ReadAlertMainFile()
        ReadAlertGridFile()

    End Sub

    ''' <summary>
    ''' Rebuilds the client code list from the selected client type. Index 0 gives a single selected
    ''' "OWN" entry. Index 1 clears the list and the text so a code can be typed. Index 2 lists
    ''' codes from InstClientArr. Any other index leaves the list unchanged.
    ''' </summary>
    Private Sub cmbClientType_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbClientType.LostFocus
        If cmbClientType.SelectedIndex = 0 Then
            cmbClientCode.Items.Clear()
            cmbClientCode.Items.Add("OWN")
            cmbClientCode.SelectedIndex = 0
        ElseIf cmbClientType.SelectedIndex = 1 Then
            cmbClientCode.Items.Clear()
            cmbClientCode.Text = ""
        ElseIf cmbClientType.SelectedIndex = 2 Then
            cmbClientCode.Items.Clear()

            Dim i As Integer
            ' The loop covers indexes 1 through length − 3, so entry 0 and the last two entries
            ' are skipped. For example, a length of 6 lists entries 1, 2 and 3. A length of 3 or
            ' less gives an end below the start, so the loop adds nothing.
            For i = 1 To InstClientArr.GetLength(0) - 3
                cmbClientCode.Items.Add(InstClientArr(i).ClientCode)
            Next
            ' The first item is selected only when that range holds at least one client.
            If cmbClientCode.Items.Count > 0 Then cmbClientCode.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Fills column 0 with product codes. ProdArr entry 0 is skipped and entry i goes to row i − 1.
    ''' For example, entries 0..3 give three rows holding entries 1, 2 and 3 in rows 0, 1 and 2.
    ''' </summary>
    Public Function fillProdNameINGrid()
        Dim i As Integer
        With MainGrid.Sheets(0)
            .Rows.Count = ProdArr.Length - 1
            For i = 1 To UBound(ProdArr)

                ' Only the first 10 characters are shown. Saved grid records store this truncated
                ' text, so ReadAlertGridFile compares truncated names as well.
                .Cells(i - 1, cMainGrid.ProductName).Text = Strings.Left(ProdArr(i).ProdCode, 10)
            Next

        End With

    End Function

    ''' <summary>
    ''' Saves the main settings, then the grid settings. ReDim with an upper bound of −1 leaves
    ''' AlertSetArr with zero elements before ReadAlertSetToArr runs. The form is then closed
    ''' through the Cancel handler.
    ''' </summary>
    Private Sub btnConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfirm.Click

        MakeAlertXMLFile()
        MakeAlertGridSetting()
        ReDim AlertSetArr(-1)
        ReadAlertSetToArr()
        btnCancel_Click(sender, New System.EventArgs())
    End Sub

#End Region

#Region "   Set the Two Main Grids..."

    ''' <summary>
    ''' Gives each column its own cell type object. The display column and the five check columns
    ''' use check boxes, and the five threshold columns use number cells. Some variable names do not
    ''' match their columns: _NumberCellMktLots goes to QtyM, _NumberCellPrice to ValM and
    ''' _NumberCellPerc to PriceM.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim _NumberCellYN As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim _NumberCellQty As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim _NumberCellValue As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim _NumberCellTradePrice As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim _NumberCellClose As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim _NumberCellChk As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim _NumberCellNos As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim _NumberCellNosWA As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim _NumberCellMktLots As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim _NumberCellPrice As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim _NumberCellPerc As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim myinputmap As New FarPoint.Win.Spread.InputMap

        ' Maps Tab to no spread action while the grid or a child has focus, so the grid does no
        ' cell navigation of its own on Tab.
        myinputmap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        myinputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' Precision per column: LTPL and LTPM allow 4 decimals, QtyM (via _NumberCellMktLots)
        ' whole numbers, ValM (via _NumberCellPrice) 2 decimals and PriceM (via _NumberCellPerc) 4
        ' decimals.
        _NumberCellNos.DecimalPlaces = 4
        _NumberCellNos.MaximumValue = 999999999.999999

        _NumberCellNosWA.DecimalPlaces = 4
        _NumberCellNosWA.MaximumValue = 999999999.999999

        _NumberCellMktLots.DecimalPlaces = 0
        _NumberCellMktLots.MaximumValue = 999999999.0

        _NumberCellPrice.DecimalPlaces = 2
        _NumberCellPrice.MaximumValue = 999999999.99

        _NumberCellPerc.DecimalPlaces = 4
        _NumberCellPerc.MaximumValue = 999999999.999999

        MainGrid.Sheets(0).ColumnHeaderVerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
        MainGrid.Sheets(0).VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)

        With MainGrid.Sheets(0)
            ' TotCols is 12, so every enum member is a valid column index.
            .Columns.Count = cMainGrid.TotCols

            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, cMainGrid.ProductName).Text = "Product Name"
            .ColumnHeader.Cells(0, cMainGrid.ProductName).BackColor = ProductName_Colur
            .ColumnHeader.Cells(0, cMainGrid.ProductName).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductName).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductName).Width = 150
            .Columns(cMainGrid.ProductName).BackColor = ProductName_Colur
            .Columns(cMainGrid.ProductName).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center


            .ColumnHeader.Cells(0, cMainGrid.DispAlert).Text = "Display on Popup Window"
            .ColumnHeader.Cells(0, cMainGrid.DispAlert).BackColor = DispAlert_Colur
            .ColumnHeader.Cells(0, cMainGrid.DispAlert).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.DispAlert).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.DispAlert).Width = 110
            .Columns(cMainGrid.DispAlert).BackColor = DispAlert_Colur
            .Columns(cMainGrid.DispAlert).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.DispAlert).CellType = _NumberCellYN

            ' The 20-pixel check columns get a blank header. The wider header of the value column
            ' beside each one labels the pair.
            .ColumnHeader.Cells(0, cMainGrid.chkLTPL).Text = " "
            .ColumnHeader.Cells(0, cMainGrid.chkLTPL).BackColor = chkLTPL_Colur
            .ColumnHeader.Cells(0, cMainGrid.chkLTPL).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.chkLTPL).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.chkLTPL).Width = 20
            .Columns(cMainGrid.chkLTPL).BackColor = chkLTPL_Colur
            .Columns(cMainGrid.chkLTPL).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.chkLTPL).CellType = _NumberCellQty

            .ColumnHeader.Cells(0, cMainGrid.LTPL).Text = "Last Trade Price Less Than"
            .ColumnHeader.Cells(0, cMainGrid.LTPL).BackColor = LTPL_Colur
            .ColumnHeader.Cells(0, cMainGrid.LTPL).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.LTPL).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.LTPL).Width = 110
            .Columns(cMainGrid.LTPL).BackColor = LTPL_Colur
            .Columns(cMainGrid.LTPL).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.LTPL).CellType = _NumberCellNos

            .ColumnHeader.Cells(0, cMainGrid.chkLTPM).Text = " "
            .ColumnHeader.Cells(0, cMainGrid.chkLTPM).BackColor = chkLTPM_Colur
            .ColumnHeader.Cells(0, cMainGrid.chkLTPM).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.chkLTPM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.chkLTPM).Width = 20
            .Columns(cMainGrid.chkLTPM).BackColor = chkLTPM_Colur
            .Columns(cMainGrid.chkLTPM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.chkLTPM).CellType = _NumberCellValue

            .ColumnHeader.Cells(0, cMainGrid.LTPM).Text = "Last Trade Price More Than"
            .ColumnHeader.Cells(0, cMainGrid.LTPM).BackColor = LTPM_Colur
            .ColumnHeader.Cells(0, cMainGrid.LTPM).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.LTPM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.LTPM).Width = 110
            .Columns(cMainGrid.LTPM).BackColor = LTPM_Colur
            .Columns(cMainGrid.LTPM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.LTPM).CellType = _NumberCellNosWA

            .ColumnHeader.Cells(0, cMainGrid.chkQty).Text = " "
            .ColumnHeader.Cells(0, cMainGrid.chkQty).BackColor = chkQty_Colur
            .ColumnHeader.Cells(0, cMainGrid.chkQty).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.chkQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.chkQty).Width = 20
            .Columns(cMainGrid.chkQty).BackColor = chkQty_Colur
            .Columns(cMainGrid.chkQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.chkQty).CellType = _NumberCellTradePrice

            .ColumnHeader.Cells(0, cMainGrid.QtyM).Text = "Total Volume More"
            .ColumnHeader.Cells(0, cMainGrid.QtyM).BackColor = QtyM_Colur
            .ColumnHeader.Cells(0, cMainGrid.QtyM).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.QtyM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.QtyM).Width = 90
            .Columns(cMainGrid.QtyM).BackColor = QtyM_Colur
            .Columns(cMainGrid.QtyM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.QtyM).CellType = _NumberCellMktLots

            .ColumnHeader.Cells(0, cMainGrid.chkVal).Text = " "
            .ColumnHeader.Cells(0, cMainGrid.chkVal).BackColor = chkVal_Colur
            .ColumnHeader.Cells(0, cMainGrid.chkVal).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.chkVal).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.chkVal).Width = 20
            .Columns(cMainGrid.chkVal).BackColor = chkVal_Colur
            .Columns(cMainGrid.chkVal).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.chkVal).CellType = _NumberCellClose

            .ColumnHeader.Cells(0, cMainGrid.ValM).Text = "Total Value More"
            .ColumnHeader.Cells(0, cMainGrid.ValM).BackColor = ValM_Colur
            .ColumnHeader.Cells(0, cMainGrid.ValM).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.ValM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ValM).Width = 90
            .Columns(cMainGrid.ValM).BackColor = ValM_Colur
            .Columns(cMainGrid.ValM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ValM).CellType = _NumberCellPrice

            .ColumnHeader.Cells(0, cMainGrid.chkPrice).Text = " "
            .ColumnHeader.Cells(0, cMainGrid.chkPrice).BackColor = chkPrice_Colur
            .ColumnHeader.Cells(0, cMainGrid.chkPrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.chkPrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.chkPrice).Width = 20
            .Columns(cMainGrid.chkPrice).BackColor = chkPrice_Colur
            .Columns(cMainGrid.chkPrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.chkPrice).CellType = _NumberCellChk

            .ColumnHeader.Cells(0, cMainGrid.PriceM).Text = "Avg. Price More"
            .ColumnHeader.Cells(0, cMainGrid.PriceM).BackColor = PriceM_Colur
            .ColumnHeader.Cells(0, cMainGrid.PriceM).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.PriceM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.PriceM).Width = 100
            .Columns(cMainGrid.PriceM).BackColor = PriceM_Colur
            .Columns(cMainGrid.PriceM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.PriceM).CellType = _NumberCellPerc

        End With

        ' Only the display column and the five check columns are unlocked explicitly below.
        ' Threshold cells are unlocked row by row in ButtonClicked, LeaveCell and
        ' ReadAlertGridFile when their check is ticked.
        setGridRow(MainGrid, 0)

        With MainGrid.Sheets(0)
            .Columns(cMainGrid.DispAlert).Locked = False

            .Columns(cMainGrid.chkLTPL).Locked = False
            .Columns(cMainGrid.chkLTPM).Locked = False
            .Columns(cMainGrid.chkQty).Locked = False
            .Columns(cMainGrid.chkVal).Locked = False
            .Columns(cMainGrid.chkPrice).Locked = False

        End With
    End Function

#End Region

#Region "   Create XML Data Files"

    ''' <summary>
    ''' Packs the controls into comma-separated fields. ReadAlertMainFile splits each string on
    ''' commas and reads it by position, so field order here must match the read side. Each piece
    ''' must be comma-free to land back in its own control.
    ''' </summary>
    Public Function MakeAlertXMLFile()

        Dim ObjAlertMain As New Utility.AlertMainClass
        Dim ObjAlertMainSettings As New Utility.AlertMainSettingsClass

        ' These globals take effect right away, before the settings are stored.
        AlertBeepSound = ChkBeeponTrade.Checked
        InstAlertFlag = ChkInstSubmittion.Checked

        ' Seven flags in fixed order: Deletion, InstSubmittion, ShowTips, DispTooltips,
        ' BeeponTrade, SingleEnterOrderSub, AutoLogoff. For example, with only the beep box
        ' checked the string is "N,N,N,N,Y,N,N".
        Dim Confirmation As String = IIf(ChkDeletion.Checked = True, "Y", "N") & ","
        Confirmation += IIf(ChkInstSubmittion.Checked = True, "Y", "N") & ","
        Confirmation += IIf(ChkShowTips.Checked = True, "Y", "N") & ","
        Confirmation += IIf(ChkDispTooltips.Checked = True, "Y", "N") & ","
        Confirmation += IIf(ChkBeeponTrade.Checked = True, "Y", "N") & ","
        Confirmation += IIf(chkSingleEnterOrderSub.Checked = True, "Y", "N") & ","
        Confirmation += IIf(chkAutoLogoff.Checked = True, "Y", "N")
        ' The auto logoff choice is also copied to Start.ALOFlag_XML at save time.
        Start.ALOFlag_XML = chkAutoLogoff.Checked
        ObjAlertMain.Confirmation = Trim(Confirmation)

        ' Three fields: protection text, client type text and client code text. On read, the type
        ' text is restored first so the code list can be rebuilt before the code text is set.
        Dim DefaultValue As String = txtProtection.Text & ","
        DefaultValue += cmbClientType.Text & ","
        DefaultValue += cmbClientCode.Text

        ObjAlertMain.DefaultValue = Trim(DefaultValue)

        Dim OrderSubmitKey As String = IIf(OptALTOnly.Checked, "Y", "N") & ","
        OrderSubmitKey += IIf(OptAltEnter.Checked, "Y", "N") & ","
        OrderSubmitKey += IIf(OptEnterEnter.Checked, "Y", "N")

        ObjAlertMain.OrderSubmitKey = Trim(OrderSubmitKey)

        ' Two option flags followed by the raw lots text. OptMarketQty_CheckedChanged sets that
        ' text to 0 when market quantity is chosen.
        Dim Quantity As String = IIf(OptMarketQty.Checked, "Y", "N") & ","
        Quantity += IIf(OptMarketLots.Checked, "Y", "N") & ","
        Quantity += txtQtyMktLots.Text

        ObjAlertMain.Quantity = Trim(Quantity)

        Dim FlatFileDelimiters As String = IIf(OptPipe.Checked, "Y", "N") & ","
        FlatFileDelimiters += IIf(OptComma.Checked, "Y", "N")
        ObjAlertMain.FlatFileDelimiters = Trim(FlatFileDelimiters)

        Dim FailoverAction As String = IIf(optAutoSquareOff.Checked, "Y", "N") & ","
        FailoverAction += IIf(optNoAction.Checked, "Y", "N")
        ObjAlertMain.FailoverAction = Trim(FailoverAction)
        ' The failover choice is also kept in the global gSquareOffFlag, set True only when auto
        ' square-off is selected.
        gSquareOffFlag = IIf(optAutoSquareOff.Checked = True, True, False)

        Dim TrendRelatedTo As String = IIf(OptLastTradePrice.Checked, "Y", "N") & ","
        TrendRelatedTo += IIf(OptWtAvgPrice.Checked, "Y", "N")
        ObjAlertMain.TrendRelatedTo = Trim(TrendRelatedTo)

        Dim BuyColor As String = IIf(OptRed.Checked, "Y", "N") & ","
        BuyColor += IIf(OptBlue.Checked, "Y", "N")
        ObjAlertMain.BuyColor = Trim(BuyColor)

        Dim CurrencyFormat As String = IIf(OptLakhs.Checked, "Y", "N") & ","
        CurrencyFormat += IIf(OptMillion.Checked, "Y", "N") & ","
        CurrencyFormat += IIf(OptNone.Checked, "Y", "N")
        ObjAlertMain.CurrencyFormat = Trim(CurrencyFormat)

        ' AltSetFlag comes from the global of that name, not from a control. SpreadAttemptOnce is
        ' always written as "Y".
        ObjAlertMain.AltSetFlag = AltSetFlag
        ObjAlertMain.SpreadAttemptOnce = "Y"

        ' Adds a new record only when ReadAlertMainFile found none at load. Otherwise the existing
        ' record is updated.
        If ModiFlag = False Then
            ObjAlertMainSettings.AddElement(ObjAlertMain)
        Else
            ObjAlertMainSettings.SetElement(ObjAlertMain)
        End If

    End Function

#End Region

#Region "  Read XML File"

    ''' <summary>
    ''' Loads only the first stored record. If there is no record, or the first one is Nothing, the
    ''' method exits without setting ModiFlag, so Confirm will add a new record.
    ''' </summary>
    Public Function ReadAlertMainFile()

        Dim ObjAlertMainSettings As New Utility.AlertMainSettingsClass
        Dim ObjAlertMain As Utility.AlertMainClass

        ObjAlertMainSettings.ReadSettings()

        If ObjAlertMainSettings.AltDet.Count = 0 Then Exit Function

        ObjAlertMain = ObjAlertMainSettings.AltDet(0)
        If ObjAlertMain Is Nothing Then Exit Function

        ModiFlag = True

        ' Fields 0 to 5 must be present. Field 6 is read only when it exists, so a six-field
        ' string still loads and chkAutoLogoff keeps its designer value.
        Dim Confirmation As String = ObjAlertMain.Confirmation
        Dim Str1() As String = Confirmation.Split(",")
        ChkDeletion.Checked = IIf(Str1(0).ToString = "Y", True, False)
        ChkInstSubmittion.Checked = IIf(Str1(1).ToString = "Y", True, False)
        ChkShowTips.Checked = IIf(Str1(2).ToString = "Y", True, False)
        ChkDispTooltips.Checked = IIf(Str1(3).ToString = "Y", True, False)
        ChkBeeponTrade.Checked = IIf(Str1(4).ToString = "Y", True, False)
        chkSingleEnterOrderSub.Checked = IIf(Str1(5).ToString = "Y", True, False)
        If Str1.Length > 6 Then
            chkAutoLogoff.Checked = IIf(Str1(6).ToString = "Y", True, False)
        End If


        Dim DefaultValue As String = ObjAlertMain.DefaultValue
        Dim Str2() As String = DefaultValue.Split(",")
        txtProtection.Text = Str2(0).ToString
        cmbClientType.Text = Str2(1).ToString
        ' The handler is called after the type text is set so the code list matches the type. For
        ' index 1 it clears cmbClientCode.Text, so the saved code must be assigned afterwards, as
        ' it is on the next line.
        cmbClientType_LostFocus(cmbClientType, New System.EventArgs())
        cmbClientCode.Text = Str2(2).ToString

        Dim OrderSubmitKey As String = ObjAlertMain.OrderSubmitKey
        Dim Str3() As String = OrderSubmitKey.Split(",")
        OptALTOnly.Checked = IIf(Str3(0).ToString = "Y", True, False)
        OptAltEnter.Checked = IIf(Str3(1).ToString = "Y", True, False)
        OptEnterEnter.Checked = IIf(Str3(2).ToString = "Y", True, False)

        Dim Quantity As String = ObjAlertMain.Quantity
        Dim Str4() As String = Quantity.Split(",")
        OptMarketQty.Checked = IIf(Str4(0).ToString = "Y", True, False)
        OptMarketLots.Checked = IIf(Str4(1).ToString = "Y", True, False)
        txtQtyMktLots.Text = Str4(2).ToString

        Dim FlatFileDelimiters As String = ObjAlertMain.FlatFileDelimiters
        Dim Str11() As String = FlatFileDelimiters.Split(",")
        OptPipe.Checked = IIf(Str11(0).ToString = "Y", True, False)
        OptComma.Checked = IIf(Str11(1).ToString = "Y", True, False)

        Dim TrendRelatedTo As String = ObjAlertMain.TrendRelatedTo
        Dim Str77() As String = TrendRelatedTo.Split(",")
        OptLastTradePrice.Checked = IIf(Str77(0).ToString = "Y", True, False)
        OptWtAvgPrice.Checked = IIf(Str77(1).ToString = "Y", True, False)

        Dim BuyColor As String = ObjAlertMain.BuyColor
        Dim Str9() As String = BuyColor.Split(",")
        OptRed.Checked = IIf(Str9(0).ToString = "Y", True, False)
        OptBlue.Checked = IIf(Str9(1).ToString = "Y", True, False)

        Dim CurrencyFormat As String = ObjAlertMain.CurrencyFormat
        Dim Str10() As String = CurrencyFormat.Split(",")
        OptLakhs.Checked = IIf(Str10(0).ToString = "Y", True, False)
        OptMillion.Checked = IIf(Str10(1).ToString = "Y", True, False)
        OptNone.Checked = IIf(Str10(2).ToString = "Y", True, False)

        ' Failover is read last and only when at least two fields exist. A shorter string leaves
        ' both option buttons as they were.
        Dim _failoverAction As String = ObjAlertMain.FailoverAction
        Dim _failoverArray() As String = _failoverAction.Split(",")
        If _failoverArray.Length > 1 Then
            optAutoSquareOff.Checked = IIf(_failoverArray(0).ToString = "Y", True, False)
            optNoAction.Checked = IIf(_failoverArray(1).ToString = "Y", True, False)
        End If

    End Function

    ''' <summary>
    ''' Copies saved per-product thresholds into the grid. Each record is compared with column 0 of
    ''' every row, so every row with a matching name is updated, and records whose product is not in
    ''' the grid are ignored. Each threshold cell is locked when its check is False. For example, a
    ''' record with ChkQtyM "N" and QtyM "500" shows 500 in column 7, locked.
    ''' </summary>
    Public Function ReadAlertGridFile()

        Dim ObjAlertGrid As New Utility.AlertGrid_Settings
        Dim ObjAlertGridSettings As New Utility.AlertSettingsGrid

        ObjAlertGridSettings.ReadSettings()

        If ObjAlertGridSettings.DefDet.Count = 0 Then Exit Function

        ' Set as soon as any record exists, even if none of them matches a row.
        GridModiflag = True

        Dim i, j As Integer

        For i = 0 To ObjAlertGridSettings.DefDet.Count - 1

            With MainGrid.Sheets(0)
                ObjAlertGrid = ObjAlertGridSettings.DefDet(i)
                For j = 0 To .Rows.Count - 1
                    If .Cells(j, 0).Text = ObjAlertGrid.ProductName Then
                        .Cells(j, 1).Value = IIf(ObjAlertGrid.DefAlertTicker = "Y", True, False)

                        .Cells(j, 2).Value = IIf(ObjAlertGrid.ChkLTPL = "Y", True, False)
                        .Cells(j, 3).Text = ObjAlertGrid.LTPL
                        ' The check cell's Value was assigned a Boolean on the line above, so Not
                        ' gives the lock state directly.
                        .Cells(j, 3).Locked = Not .Cells(j, 2).Value

                        .Cells(j, 4).Value = IIf(ObjAlertGrid.ChkLTPM = "Y", True, False)
                        .Cells(j, 5).Text = ObjAlertGrid.LTPM
                        .Cells(j, 5).Locked = Not .Cells(j, 4).Value

                        .Cells(j, 6).Value = IIf(ObjAlertGrid.ChkQtyM = "Y", True, False)
                        .Cells(j, 7).Text = ObjAlertGrid.QtyM
                        .Cells(j, 7).Locked = Not .Cells(j, 6).Value

                        .Cells(j, 8).Value = IIf(ObjAlertGrid.ChkValM = "Y", True, False)
                        .Cells(j, 9).Text = ObjAlertGrid.ValM
                        .Cells(j, 9).Locked = Not .Cells(j, 8).Value

                        .Cells(j, 10).Value = IIf(ObjAlertGrid.ChkPriceM = "Y", True, False)
                        .Cells(j, 11).Text = ObjAlertGrid.PriceM
                        .Cells(j, 11).Locked = Not .Cells(j, 10).Value

                    End If
                Next
            End With
        Next

    End Function

#End Region

#Region "  Create Grid XML File"

    ''' <summary>
    ''' Writes one record per grid row, including rows with no alerts. A fresh AlertGrid_Settings
    ''' and AlertSettingsGrid are created for each row, and Add or Set is chosen once for all rows
    ''' from GridModiflag, not per product.
    ''' </summary>
    Public Function MakeAlertGridSetting()
        Dim ObjAlertGrid_Settings As Utility.AlertGrid_Settings
        Dim ObjAlertSettingsGrid As Utility.AlertSettingsGrid
        With MainGrid.Sheets(0)
            Dim i As Integer
            For i = 0 To .Rows.Count - 1
                ObjAlertGrid_Settings = New Utility.AlertGrid_Settings
                ObjAlertSettingsGrid = New Utility.AlertSettingsGrid

                ObjAlertGrid_Settings.ProductName = .Cells(i, 0).Text
                ObjAlertGrid_Settings.DefAlertTicker = IIf(.Cells(i, 1).Value = True, "Y", "N")

                ' A threshold is saved as active only when its box is ticked and Val of its cell
                ' is nonzero. Val gives 0 for empty or non-numeric text, so a ticked box with 0 or
                ' blank is stored as "N" while the cell text is still saved.
                ObjAlertGrid_Settings.ChkLTPL = IIf(.Cells(i, 2).Value = True And Val(.Cells(i, 3).Value) <> 0, "Y", "N")
                ObjAlertGrid_Settings.LTPL = .Cells(i, 3).Text

                ObjAlertGrid_Settings.ChkLTPM = IIf(.Cells(i, 4).Value = True And Val(.Cells(i, 5).Value) <> 0, "Y", "N")
                ObjAlertGrid_Settings.LTPM = .Cells(i, 5).Text

                ObjAlertGrid_Settings.ChkQtyM = IIf(.Cells(i, 6).Value = True And Val(.Cells(i, 7).Value) <> 0, "Y", "N")
                ObjAlertGrid_Settings.QtyM = .Cells(i, 7).Text

                ObjAlertGrid_Settings.ChkValM = IIf(.Cells(i, 8).Value = True And Val(.Cells(i, 9).Value) <> 0, "Y", "N")
                ObjAlertGrid_Settings.ValM = .Cells(i, 9).Text

                ObjAlertGrid_Settings.ChkPriceM = IIf(.Cells(i, 10).Value = True And Val(.Cells(i, 11).Value) <> 0, "Y", "N")
                ObjAlertGrid_Settings.PriceM = .Cells(i, 11).Text

                ' When none of the five thresholds is active, the display flag is forced to "N".
                ' So a row with only "Display on Popup Window" ticked is saved as not displayed.
                If (ObjAlertGrid_Settings.ChkLTPL = "N") And (ObjAlertGrid_Settings.ChkLTPM = "N") And (ObjAlertGrid_Settings.ChkQtyM = "N") And (ObjAlertGrid_Settings.ChkValM = "N") And (ObjAlertGrid_Settings.ChkPriceM = "N") Then
                    ObjAlertGrid_Settings.DefAlertTicker = "N"
                End If

                If GridModiflag = False Then
                    ObjAlertSettingsGrid.AddElement(ObjAlertGrid_Settings)
                Else
                    ObjAlertSettingsGrid.SetElement(ObjAlertGrid_Settings)
                End If

            Next

        End With
    End Function

#End Region


#Region "  Grid events..."

    Private Sub txtPAPortNo_Validating(ByVal sender As System.Object, ByVal e As CancelEventArgs)
    End Sub

    ''' <summary>
    ''' Keeps each threshold cell in step with its check box in the same row. Unticking locks the
    ''' value cell and resets it to "0", and MakeAlertGridSetting then saves that threshold as "N".
    ''' Ticking unlocks it. Clicks in the display column fall through the Select and change nothing
    ''' here.
    ''' </summary>
    Private Sub MainGrid_ButtonClicked(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles MainGrid.ButtonClicked
        With MainGrid.Sheets(0)
            Select Case e.Column

                Case cMainGrid.chkLTPL
                    .Cells(e.Row, cMainGrid.LTPL).Locked = Not (.Cells(e.Row, e.Column).Value)
                    If Not (.Cells(e.Row, e.Column).Value) Then
                        .Cells(e.Row, cMainGrid.LTPL).Text = "0"
                    End If

                Case cMainGrid.chkLTPM
                    .Cells(e.Row, cMainGrid.LTPM).Locked = Not (.Cells(e.Row, e.Column).Value)
                    If Not (.Cells(e.Row, e.Column).Value) Then
                        .Cells(e.Row, cMainGrid.LTPM).Text = "0"
                    End If
                Case cMainGrid.chkPrice
                    .Cells(e.Row, cMainGrid.PriceM).Locked = Not (.Cells(e.Row, e.Column).Value)
                    If Not (.Cells(e.Row, e.Column).Value) Then
                        .Cells(e.Row, cMainGrid.PriceM).Text = "0"
                    End If

                Case cMainGrid.chkQty
                    .Cells(e.Row, cMainGrid.QtyM).Locked = Not (.Cells(e.Row, e.Column).Value)
                    If Not (.Cells(e.Row, e.Column).Value) Then
                        .Cells(e.Row, cMainGrid.QtyM).Text = "0"
                    End If

                Case cMainGrid.chkVal
                    .Cells(e.Row, cMainGrid.ValM).Locked = Not (.Cells(e.Row, e.Column).Value)
                    If Not (.Cells(e.Row, e.Column).Value) Then
                        .Cells(e.Row, cMainGrid.ValM).Text = "0"
                    End If

            End Select
        End With
    End Sub

    Private Sub MainGrid_EditModeOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainGrid.EditModeOff

    End Sub

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' The = comparison binds tighter than And, so this tests Control together with KeyCode = F
        ' and opens the grid's own search dialog on the active sheet.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' When the user leaves a ticked check cell, its threshold cell is unlocked and made active, so
    ''' keyboard entry goes straight to the value. Leaving an unticked check cell, or any other
    ''' column, does nothing.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        Select Case e.Column
            Case cMainGrid.chkQty
                If MainGrid.Sheets(0).Cells(e.Row, cMainGrid.chkQty).Value = True Then
                    MainGrid.Sheets(0).Cells(e.Row, cMainGrid.QtyM).Locked = False
                    MainGrid.Sheets(0).SetActiveCell(e.Row, cMainGrid.QtyM)
                End If

            Case cMainGrid.chkLTPL
                If MainGrid.Sheets(0).Cells(e.Row, cMainGrid.chkLTPL).Value = True Then
                    MainGrid.Sheets(0).Cells(e.Row, cMainGrid.LTPL).Locked = False
                    MainGrid.Sheets(0).SetActiveCell(e.Row, cMainGrid.LTPL)
                End If

            Case cMainGrid.chkLTPM
                If MainGrid.Sheets(0).Cells(e.Row, cMainGrid.chkLTPM).Value = True Then
                    MainGrid.Sheets(0).Cells(e.Row, cMainGrid.LTPM).Locked = False
                    MainGrid.Sheets(0).SetActiveCell(e.Row, cMainGrid.LTPM)
                End If

            Case cMainGrid.chkVal
                If MainGrid.Sheets(0).Cells(e.Row, cMainGrid.chkVal).Value = True Then
                    MainGrid.Sheets(0).Cells(e.Row, cMainGrid.ValM).Locked = False
                    MainGrid.Sheets(0).SetActiveCell(e.Row, cMainGrid.ValM)
                End If

            Case cMainGrid.chkPrice
                If MainGrid.Sheets(0).Cells(e.Row, cMainGrid.chkPrice).Value = True Then
                    MainGrid.Sheets(0).Cells(e.Row, cMainGrid.PriceM).Locked = False
                    MainGrid.Sheets(0).SetActiveCell(e.Row, cMainGrid.PriceM)
                End If
        End Select

    End Sub

#End Region

#Region "  Combo events..."

    ''' <summary>
    ''' The client code box is disabled for index 0, whose only entry is the fixed "OWN" code.
    ''' </summary>
    Private Sub cmbClientType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbClientType.SelectedIndexChanged
        If cmbClientType.SelectedIndex = 0 Then
            cmbClientCode.Enabled = False
        Else
            cmbClientCode.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Choosing market quantity resets the lots text to "0" and disables it. The next handler only
    ''' re-enables it, so the 0 stays until the user edits it.
    ''' </summary>
    Private Sub OptMarketQty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptMarketQty.CheckedChanged
        If OptMarketQty.Checked = True Then
            txtQtyMktLots.Text = 0
            txtQtyMktLots.Enabled = False
        End If
    End Sub

    Private Sub OptMarketLots_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptMarketLots.CheckedChanged
        If OptMarketLots.Checked = True Then
            txtQtyMktLots.Enabled = True
        End If
    End Sub

    Private Sub cmbClientCode_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbClientCode.KeyPress
        ' Lowercase letters a to z are uppercased as typed. Every other key passes through
        ' unchanged.
        If e.KeyChar >= "a" And e.KeyChar <= "z" Then e.KeyChar = UCase(e.KeyChar)
    End Sub

#End Region

    ''' <summary>
    ''' Applies the clsCustColor theme to the listed group boxes, labels, checkboxes, option
    ''' buttons, the action bar and the two buttons, then to the grid via SetGridSkin. Controls not
    ''' named here keep their designer colours. The return value is always True.
    ''' </summary>
    Public Function SetColor() As Boolean
        Me.GroupBox1.ForeColor = clsCustColor.GroupBox_ForeColor
        Me.GroupBox1.BackColor = clsCustColor.GroupBox_BackColor
        Me.Label1.ForeColor = clsCustColor.Label_GroupBox_ForeColor
        Me.Label1.BackColor = clsCustColor.Label_GroupBox_BackColor
        Me.ChkDeletion.ForeColor = clsCustColor.ChkBox_GroupBox_ForeColor
        Me.ChkDeletion.BackColor = clsCustColor.ChkBox_GroupBox_BackColor
        Me.ChkInstSubmittion.ForeColor = clsCustColor.ChkBox_GroupBox_ForeColor
        Me.ChkInstSubmittion.BackColor = clsCustColor.ChkBox_GroupBox_BackColor
        Me.ChkBeeponTrade.ForeColor = clsCustColor.ChkBox_GroupBox_ForeColor
        Me.ChkBeeponTrade.BackColor = clsCustColor.ChkBox_GroupBox_BackColor
        Me.chkSingleEnterOrderSub.ForeColor = clsCustColor.ChkBox_GroupBox_ForeColor
        Me.chkSingleEnterOrderSub.BackColor = clsCustColor.ChkBox_GroupBox_BackColor

        Me.GroupBox2.ForeColor = clsCustColor.GroupBox_ForeColor
        Me.GroupBox2.BackColor = clsCustColor.GroupBox_BackColor

        Me.Label2.ForeColor = clsCustColor.Label_GroupBox_ForeColor
        Me.Label2.BackColor = clsCustColor.Label_GroupBox_BackColor
        Me.Label3.ForeColor = clsCustColor.Label_GroupBox_ForeColor
        Me.Label3.BackColor = clsCustColor.Label_GroupBox_BackColor
        Me.Label18.ForeColor = clsCustColor.Label_GroupBox_ForeColor
        Me.Label18.BackColor = clsCustColor.Label_GroupBox_BackColor
        Me.Label19.ForeColor = clsCustColor.Label_GroupBox_ForeColor
        Me.Label19.BackColor = clsCustColor.Label_GroupBox_BackColor
        Me.Label20.ForeColor = clsCustColor.Label_GroupBox_ForeColor
        Me.Label20.BackColor = clsCustColor.Label_GroupBox_BackColor

        Me.GroupBox5.ForeColor = clsCustColor.GroupBox_ForeColor
        Me.GroupBox5.BackColor = clsCustColor.GroupBox_BackColor
        Me.OptPipe.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor
        Me.OptPipe.BackColor = clsCustColor.RadioButton_GroupBox_BackColor
        Me.OptComma.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor
        Me.OptComma.BackColor = clsCustColor.RadioButton_GroupBox_BackColor

        Me.GroupBox11.ForeColor = clsCustColor.GroupBox_ForeColor
        Me.GroupBox11.BackColor = clsCustColor.GroupBox_BackColor
        Me.optAutoSquareOff.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor
        Me.optAutoSquareOff.BackColor = clsCustColor.RadioButton_GroupBox_BackColor
        Me.optNoAction.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor
        Me.optNoAction.BackColor = clsCustColor.RadioButton_GroupBox_BackColor

        Me.Panel3.BackColor = clsCustColor.ActionBar_BackColor
        Me.btnConfirm.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnConfirm.BackColor = clsCustColor.ActionButton_BackColor
        Me.btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(MainGrid)

        Return True
    End Function

End Class
