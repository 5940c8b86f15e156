' Queries client-wise positions for delivery contracts and shows them in MainGrid. On Load the
' form builds an in-memory table, binds it to MainGrid and registers UMSRouteObj for message type
' 1605 with the message bridge. btnQuery_Click sends a request through NIML_MsgBridge.DispatchMsg
' and then spins on Application.DoEvents until ExitFlag is set, for example by a matching 1605
' notification, by a 72-byte reply or by closing the form. The reply bytes go to FillGridData,
' which decodes fixed-size client records into tmpTable and rebinds MainGrid through a sorted
' DataView. ConfMainGrid then reapplies the headers and cell types. ExitFlag, CurrReq, Me.Tag and
' SocketRcvArr are the state shared between the button handler and the message callbacks.
Imports System.Data
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Text
Imports System.IO


Partial Public Class frmQR_ClientwisePosition_DC
    Inherits System.Windows.Forms.Form

#Region "Form Events"
    ''' <summary>
    ''' The order of steps matters. Columns are added to tmpTable before it is bound to sheet 0, and
    ''' ConfMainGrid runs after binding so its headers and cell types apply to the bound columns.
    ''' Registering type 1605 is what lets UMSRouteObj_UMSArrived see the notification that ends a
    ''' pending query.
    ''' </summary>
    Private Sub frmQR_ClientwisePosition_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call setFormPosition(Me)
        Call SetColor()
        Dim column As DataColumn = New DataColumn
        btnQrySel.Visible = False
        UMSRouteObj.RegisterUMSType(1605)


        ' Adding the route object to the bridge's register is what routes notifications to this
        ' form. FormClosing removes it again.
        NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' The order in which columns are added fixes the grid indexes that ConfMainGrid
        ' configures: 0 GroupId, 1 ClientCode, 2 Symbol, 3 AssetCode, 4 to 8 the buy, sell and net
        ' quantities, 9 RemQty, 10 SeriesId. ClientCode's MaxLength of 25 matches the 25-byte
        ' field that FillGridData reads.
        column = New DataColumn
        column.ColumnName = "GroupId"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 10
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "ClientCode"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 25
        tmpTable.Columns.Add(column)


        column = New DataColumn
        column.ColumnName = "Symbol"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 40
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "AssetCode"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 20
        tmpTable.Columns.Add(column)


        ' Quantities are Int32, so NetQuantity can go negative when total sells exceed total buys.
        ' FillGridData fills each of them from a 4-byte reply field.
        column = New DataColumn
        column.ColumnName = "TotBuyQuantity"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "BuyQuantity"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "TotSellQuantity"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "SellQuantity"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)


        column = New DataColumn
        column.ColumnName = "NetQuantity"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "RemQty"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "SeriesId"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)


        MainGrid.Sheets(0).DataSource = tmpTable

        ' A column index of -1 turns auto-sort on for every column, and the initial sort is on
        ' column 0, GroupId.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)

        MainGrid.Sheets(0).AutoSortColumn(0)

        Call ConfMainGrid()
        LastCol = 0

        If (MemberCd IsNot Nothing) Then
        End If

        Call FillCmbGroupId()

        Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Press Query Button !")

    End Sub

    Private Sub frmQR_ClientwisePosition_DC_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Ends a query wait that may still be running and stops message delivery to this form.
        ExitFlag = True
        NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Reads DL_GROUPS.dat from PathStr only when the trade id equals the trading member id. On the
    ''' test server it compares the TDef_ pair, and otherwise the Def_ pair. Any other id, or a
    ''' missing file, makes it do nothing. It returns Nothing in every case.
    ''' </summary>
    Public Function FillCmbGroupId()

        Dim GroupArrayList As ArrayList = New ArrayList
        Dim strArray() As String
        Dim DLFileName As String
        Dim objReader As StreamReader
        Dim sLine As String

        DLFileName = PathStr + "\DL_GROUPS.dat"
        Dim tmpGroupId As String

        Select Case CStr(IIf(ServerType = eCurrEvnt.TEST_SERVER, TDef_Trade_Id, Def_Trade_Id))
            Case IIf(ServerType = eCurrEvnt.TEST_SERVER, TDef_Trad_Mem_Id, Def_Trad_Mem_Id)
                If (File.Exists(DLFileName)) Then
                    objReader = New StreamReader(DLFileName)
                    sLine = objReader.ReadLine()
                    Do Until sLine Is Nothing

                        ' Each line is pipe-separated, with the group id in the first field.
                        ' tmpGroupId changes only when that field differs from the previous
                        ' line's, so a run of lines for one group counts once. A line with no pipe
                        ' still yields a single field, and an empty line yields an empty string,
                        ' so strArray(0) always exists.
                        strArray = sLine.Split("|")
                        If (tmpGroupId <> strArray(0)) Then
                            tmpGroupId = strArray(0)
                        End If

                        sLine = objReader.ReadLine()
                    Loop
                    objReader.Close()
                End If

            Case Else

        End Select

        Return Nothing
    End Function

    Private Sub cmbClientType_LostFocus(sender As Object, e As EventArgs)
        Dim i As Integer

    End Sub
    ''' <summary>
    ''' Lays out MainGrid sheet 0 as 11 columns under a two-row header in which each caption spans
    ''' both rows. It is called on Load and again after every rebind in btnQuery_Click, so the
    ''' layout applies to whichever table or view is currently the data source. It returns Nothing.
    ''' </summary>
    Public Function ConfMainGrid()
        With MainGrid
            Dim DTType As New FarPoint.Win.Spread.CellType.DateTimeCellType
            Dim g_NumCellType1 As New FarPoint.Win.Spread.CellType.NumberCellType
            Dim g_NumCellType2 As New FarPoint.Win.Spread.CellType.NumberCellType
            Dim g_NumCellType3 As New FarPoint.Win.Spread.CellType.NumberCellType
            Dim g_NumCellType4 As New FarPoint.Win.Spread.CellType.NumberCellType
            Dim g_NumCellType5 As New FarPoint.Win.Spread.CellType.NumberCellType
            Dim g_NumCellType As New FarPoint.Win.Spread.CellType.NumberCellType
            Dim colcnt As Integer
            '-----------------------------
            Dim gInputMap As New FarPoint.Win.Spread.InputMap

            '-----------------------------------------------------------------
            gInputMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            ' Mapping Tab and Escape to no action stops the grid from acting on those keys while
            ' focus is inside it. The second GetInputMap call fetches the same map again before
            ' Escape is added.
            gInputMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
            gInputMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            gInputMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
            '-----------------------------------------------------------------
            DTType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate

            g_NumCellType1.DecimalPlaces = 2
            g_NumCellType1.MaximumValue = 999999999999.99

            g_NumCellType.DecimalPlaces = 2
            g_NumCellType.MaximumValue = 999999999999.99

            ' Quantity columns use whole-number types capped at 999999. The two-decimal types
            ' allow values up to 999999999999.99.
            g_NumCellType2.DecimalPlaces = 0
            g_NumCellType2.MaximumValue = 999999

            g_NumCellType3.DecimalPlaces = 0
            g_NumCellType3.MaximumValue = 999999

            g_NumCellType4.DecimalPlaces = 0
            g_NumCellType4.MaximumValue = 999999

            g_NumCellType5.DecimalPlaces = 0
            g_NumCellType5.MaximumValue = 999999
            '-----------------------------------------------------------------

            With .Sheets(0)
                ' Captions go in header row 0. ColumnHeaderSpan.Add(0, c, 2, 1) merges rows 0 and
                ' 1 of column c into a single header cell.
                .Columns.Count = 11
                .ColumnHeader.RowCount = 2
                ' GROUP ID
                .Models.ColumnHeaderSpan.Add(0, 0, 2, 1)
                .ColumnHeader.Cells(0, 0).Text = "Group Id"
                .ColumnHeader.Cells.Get(0, 0).HorizontalAlignment = CellHorizontalAlignment.Left
                .ColumnHeader.Cells.Get(0, 0).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(0).Width = 100
                .Columns(0).VerticalAlignment = CellVerticalAlignment.Center
                ' GroupId stays hidden because FillGridData sets it to an empty string for every
                ' row.
                .Columns(0).Visible = False

                'CLIENT CODE
                .Models.ColumnHeaderSpan.Add(0, 1, 2, 1)
                .ColumnHeader.Cells(0, 1).Text = "Client Code"
                .ColumnHeader.Cells.Get(0, 1).HorizontalAlignment = CellHorizontalAlignment.Left
                .ColumnHeader.Cells.Get(0, 1).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(1).Width = 100
                .Columns(1).VerticalAlignment = CellVerticalAlignment.Center

                'SYMBOL
                .Models.ColumnHeaderSpan.Add(0, 2, 2, 1)
                .ColumnHeader.Cells(0, 2).Text = "Symbol"
                .ColumnHeader.Cells.Get(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left
                .ColumnHeader.Cells.Get(0, 2).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(2).Width = 100
                .Columns(2).VerticalAlignment = CellVerticalAlignment.Center

                'UNDERLYING CODE
                .Models.ColumnHeaderSpan.Add(0, 3, 2, 1)
                .ColumnHeader.Cells(0, 3).Text = "Underlying Code"
                .ColumnHeader.Cells.Get(0, 3).HorizontalAlignment = CellHorizontalAlignment.Left
                .ColumnHeader.Cells.Get(0, 3).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(3).Width = 90
                .Columns(3).VerticalAlignment = CellVerticalAlignment.Center

                'TOTAL BUY QUANTITY
                .Models.ColumnHeaderSpan.Add(0, 4, 2, 1)
                .ColumnHeader.Cells(0, 4).Text = "Total Buy Quantity"
                .ColumnHeader.Cells.Get(0, 4).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(0, 4).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(4).Width = 120
                .Columns(4).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(4).CellType = g_NumCellType2

                'BUY QUANTITY
                .Models.ColumnHeaderSpan.Add(0, 5, 2, 1)
                .ColumnHeader.Cells(0, 5).Text = "Buy Quantity"
                .ColumnHeader.Cells.Get(0, 5).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(0, 5).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(5).Width = 120
                .Columns(5).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(5).CellType = g_NumCellType2

                'Sell Total Quantity
                .Models.ColumnHeaderSpan.Add(0, 6, 2, 1)
                .ColumnHeader.Cells(0, 6).Text = "Total Sell Quantity"
                .ColumnHeader.Cells.Get(0, 6).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(0, 6).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(6).Width = 120
                .Columns(6).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(6).CellType = g_NumCellType3

                'SELL QUANTITY
                .Models.ColumnHeaderSpan.Add(0, 7, 2, 1)
                .ColumnHeader.Cells(0, 7).Text = "Sell Quantity"
                .ColumnHeader.Cells.Get(0, 7).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(0, 7).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(7).Width = 120
                .Columns(7).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(7).CellType = g_NumCellType3

                'NET QUANTITY
                .Models.ColumnHeaderSpan.Add(0, 8, 2, 1)
                .ColumnHeader.Cells(0, 8).Text = "Net Quantity"
                .ColumnHeader.Cells.Get(0, 8).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(0, 8).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(8).Width = 120
                .Columns(8).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(8).CellType = g_NumCellType4

                ' SERIES ID
                .ColumnHeader.Cells(0, 9).Text = "SeriesId"
                .Columns(9).Visible = False
                ' REM QTY 
                .ColumnHeader.Cells(0, 10).Text = "RemQty"
                .Columns(10).Visible = False

                ' Every column is locked against editing. Each column's data cells take the
                ' horizontal alignment of that column's cell in the second header row.
                For colcnt = 0 To .Columns.Count - 1
                    .Columns(colcnt).Locked = True
                    .Columns(colcnt).HorizontalAlignment = .ColumnHeader.Cells(1, colcnt).HorizontalAlignment
                Next
            End With

            With MainGrid.Sheets(0)
                .Columns(0).Locked = True
                .Columns(2).Locked = True
                .Columns(3).Locked = True
                .Columns(5).Locked = True
                .Columns(7).Locked = True
                .Columns(8).Locked = True
            End With
        End With

        Return Nothing
    End Function
    ''' <summary>
    ''' Lays out SpreadGrid sheet 0 as 16 columns. The first five are identity columns, with column
    ''' 0 hidden, and their captions span both header rows. Three grouped captions follow on header
    ''' row 0: Current Spread over columns 5 and 6, Best Price over 7 to 9, and Max Quantity over 10
    ''' to 12, with their sub-captions on row 1. Columns 13 to 15 are hidden. It returns Nothing.
    ''' </summary>
    Public Function ConfSpreadGrid()
        With SpreadGrid

            Dim g_NumCellType5 As New FarPoint.Win.Spread.CellType.NumberCellType
            Dim g_NumCellType6 As New FarPoint.Win.Spread.CellType.NumberCellType
            Dim g_NumCellType4 As New FarPoint.Win.Spread.CellType.NumberCellType
            Dim colcnt As Integer

            '-----------------------------
            Dim gInputMap As New FarPoint.Win.Spread.InputMap

            '-----------------------------------------------------------------
            gInputMap = SpreadGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            gInputMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
            gInputMap = SpreadGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            gInputMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

            '-----------------------------------------------------------------
            g_NumCellType5.DecimalPlaces = 0
            g_NumCellType5.MaximumValue = 999999

            g_NumCellType6.DecimalPlaces = 2
            g_NumCellType6.MaximumValue = 999999999999.99

            g_NumCellType4.DecimalPlaces = 2
            g_NumCellType4.MaximumValue = 999999999999.99

            '-----------------------------------------------------------------
            With .Sheets(0)
                .Columns.Count = 16
                .ColumnHeader.RowCount = 2
                'GROUP ID
                .Models.ColumnHeaderSpan.Add(0, 0, 2, 1)
                .ColumnHeader.Cells(0, 0).Text = "Group Id"
                .ColumnHeader.Cells.Get(0, 0).HorizontalAlignment = CellHorizontalAlignment.Left
                .ColumnHeader.Cells.Get(0, 0).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(0).Width = 65
                .Columns(0).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(0).Visible = False

                ' CLIENT CODE 
                .Models.ColumnHeaderSpan.Add(0, 1, 2, 1)
                .ColumnHeader.Cells(0, 1).Text = "Client Code"
                .ColumnHeader.Cells.Get(0, 1).HorizontalAlignment = CellHorizontalAlignment.Left
                .ColumnHeader.Cells.Get(0, 1).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(1).Width = 60
                .Columns(1).VerticalAlignment = CellVerticalAlignment.Center

                ' BADLA TYPE 
                .Models.ColumnHeaderSpan.Add(0, 2, 2, 1)
                .ColumnHeader.Cells(0, 2).Text = "Badla Type"
                .ColumnHeader.Cells.Get(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left
                .ColumnHeader.Cells.Get(0, 2).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(2).Width = 42
                .Columns(2).VerticalAlignment = CellVerticalAlignment.Center

                ' NEAR MONTH SERIES
                .Models.ColumnHeaderSpan.Add(0, 3, 2, 1)
                .ColumnHeader.Cells(0, 3).Text = "Near Month Series"
                .ColumnHeader.Cells.Get(0, 3).HorizontalAlignment = CellHorizontalAlignment.Left
                .ColumnHeader.Cells.Get(0, 3).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(3).Width = 120
                .Columns(3).VerticalAlignment = CellVerticalAlignment.Center

                ' FAR MONTH SERIES
                .Models.ColumnHeaderSpan.Add(0, 4, 2, 1)
                .ColumnHeader.Cells(0, 4).Text = "Far Month Series"
                .ColumnHeader.Cells.Get(0, 4).HorizontalAlignment = CellHorizontalAlignment.Left
                .ColumnHeader.Cells.Get(0, 4).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(4).Width = 120
                .Columns(4).VerticalAlignment = CellVerticalAlignment.Center


                ' CURRENT SPREAD
                .Models.ColumnHeaderSpan.Add(0, 5, 1, 2)
                .ColumnHeader.Cells(0, 5).Text = "Current Spread"
                .ColumnHeader.Cells.Get(0, 5).HorizontalAlignment = CellHorizontalAlignment.Center
                'QUANTITY
                .ColumnHeader.Cells(1, 5).Text = "Quantity"
                .ColumnHeader.Cells.Get(1, 5).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(1, 5).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(5).Width = 62
                .Columns(5).VerticalAlignment = CellVerticalAlignment.Center
                ' Quantity columns use the whole-number type capped at 999999. Price and
                ' Profit/Unit columns use a two-decimal type capped at 999999999999.99.
                .Columns(5).CellType = g_NumCellType5

                ' PRICE 
                .ColumnHeader.Cells(1, 6).Text = "Price"
                .ColumnHeader.Cells.Get(1, 6).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(1, 6).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(6).Width = 80
                .Columns(6).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(6).CellType = g_NumCellType6

                ' BEST PRICE
                .Models.ColumnHeaderSpan.Add(0, 7, 1, 3)
                .ColumnHeader.Cells(0, 7).Text = "Best Price"
                .ColumnHeader.Cells.Get(0, 7).HorizontalAlignment = CellHorizontalAlignment.Center
                'QUANTITY
                .ColumnHeader.Cells(1, 7).Text = "Quantity"
                .ColumnHeader.Cells.Get(1, 7).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(1, 7).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(7).Width = 60
                .Columns(7).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(7).CellType = g_NumCellType5

                ' PRICE 
                .ColumnHeader.Cells(1, 8).Text = "Price"
                .ColumnHeader.Cells.Get(1, 8).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(1, 8).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(8).Width = 62
                .Columns(8).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(8).CellType = g_NumCellType4

                '' PROFIT PER UNIT 
                .ColumnHeader.Cells(1, 9).Text = "Profit/Unit"
                .ColumnHeader.Cells.Get(1, 9).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(1, 9).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(9).Width = 70
                .Columns(9).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(9).CellType = g_NumCellType4


                'MAX SPREAD QUANTITY
                .Models.ColumnHeaderSpan.Add(0, 10, 1, 3)
                .ColumnHeader.Cells(0, 10).Text = "Max Quantity"
                .ColumnHeader.Cells.Get(0, 10).HorizontalAlignment = CellHorizontalAlignment.Center
                'QUANTITY
                .ColumnHeader.Cells(1, 10).Text = "Quantity"
                .ColumnHeader.Cells.Get(1, 10).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(1, 10).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(10).Width = 60
                .Columns(10).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(10).CellType = g_NumCellType5

                ' PRICE 
                .ColumnHeader.Cells(1, 11).Text = "Price"
                .ColumnHeader.Cells.Get(1, 11).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(1, 11).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(11).Width = 62
                .Columns(11).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(11).CellType = g_NumCellType4

                '' PROFIT PER UNIT 
                .ColumnHeader.Cells(1, 12).Text = "Profit/Unit"
                .ColumnHeader.Cells.Get(1, 12).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells.Get(1, 12).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(12).Width = 70
                .Columns(12).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(12).CellType = g_NumCellType4

                .Columns(13).Visible = False
                .Columns(14).Visible = False
                .Columns(15).Visible = False

                ' Columns 5 to 12 have their second-row header cells set to right alignment above,
                ' so their data is right-aligned. Columns 0 to 4 take whatever alignment their
                ' second-row header cell already has.
                For colcnt = 0 To .Columns.Count - 1
                    .Columns(colcnt).Locked = True
                    .Columns(colcnt).HorizontalAlignment = .ColumnHeader.Cells(1, colcnt).HorizontalAlignment
                Next
            End With

        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Decodes a reply into tmpTable and rebinds MainGrid. Records are 46 bytes each, packed ten to
    ''' a packet of RepPacketSize_New bytes, and the record count comes from GetDLRows_New(ReplyArr,
    ''' 230). It uses the class fields IdxSeriesArr, SeriesDCArr and tmpDataView, and it leaves the
    ''' column layout to ConfMainGrid, which the caller runs afterwards.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)

        Dim i As Integer
        Dim MaxRows As Integer
        Dim Ind As Integer
        Dim SeriesId As Integer
        Dim column As DataColumn
        Dim row As DataRow
        Dim RepIndex As Integer

        column = New DataColumn

        ' Clearing the rows first means each query replaces the previous result instead of adding
        ' to it.
        tmpTable.Rows.Clear()
        Dim NetQty As Integer

        MaxRows = GetDLRows_New(ReplyArr, 230)

        ' This starting value is replaced inside the loop before it is ever read.
        RepIndex = 72 '8+8+4+8+8+8+4+8+4+4+8

        For i = 1 To MaxRows
            ' Ind is the packet number, and (i - Ind*10) - 1 is the slot within that packet. For i
            ' = 13: Ind = Int(12/10) = 1 and slot = 13 - 10 - 1 = 2, so RepIndex =
            ' RepPacketSize_New + 92. For i = 10: Ind = Int(9/10) = 0 and slot = 9, so RepIndex =
            ' 414.
            Ind = Int((i - 1) / 10)
            RepIndex = Ind * RepPacketSize_New + ((i - (Ind * 10)) - 1) * 46
            ' Field offsets are relative to RepIndex. SeriesId is at 232, total sell at 236, sell
            ' at 240, total buy at 244 and buy at 248, each 4 bytes long. The 25-byte client code
            ' follows at 252, ending at offset 276.
            SeriesId = GetNumber(ReplyArr, RepIndex + 232, 4)
            ' The series id selects an entry of SeriesDCArr. That entry supplies the symbol and,
            ' through its ProdId, the asset code.
            IdxSeriesArr = FindSeriesDCArrIndex(SeriesId)

            row = tmpTable.NewRow()
            row("GroupId") = ""
            row("ClientCode") = Encoding.UTF8.GetString(ReplyArr, RepIndex + 252, 25).Trim()
            row("Symbol") = SeriesDCArr(IdxSeriesArr).SeriesCode
            row("AssetCode") = GetAssetCode(SeriesDCArr(IdxSeriesArr).ProdId)
            row("TotBuyQuantity") = GetNumber(ReplyArr, RepIndex + 244, 4)
            row("TotSellQuantity") = GetNumber(ReplyArr, RepIndex + 236, 4)
            row("BuyQuantity") = GetNumber(ReplyArr, RepIndex + 248, 4)
            row("SellQuantity") = GetNumber(ReplyArr, RepIndex + 240, 4)
            ' Net is total buy minus total sell, and RemQty is its magnitude. For example, a total
            ' buy of 500 and a total sell of 800 give NetQuantity -300 and RemQty 300.
            NetQty = Val(row("TotBuyQuantity")) - Val(row("TotSellQuantity"))
            row("NetQuantity") = NetQty
            row("RemQty") = Math.Abs(NetQty)
            row("SeriesId") = SeriesId
            ' A record whose total buy and total sell are both zero is decoded but never added to
            ' the table.
            If (row("TotBuyQuantity") <> 0 Or row("TotSellQuantity") <> 0) Then
                tmpTable.Rows.Add(row)
            End If

        Next

        Try
            tmpDataView = New DataView(tmpTable)
            ' Every GroupId is empty, so in practice rows are ordered by client code, then asset
            ' code, then series id.
            tmpDataView.Sort = "GroupId,ClientCode,AssetCode,SeriesId"
            ' Binding the grid to the view instead of to tmpTable is what makes the grid show rows
            ' in this sort order.
            MainGrid.Sheets(0).DataSource = tmpDataView


        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Fetch is called on every arrival, whatever the type. Only a 1605 notification whose 4-byte
    ''' value at offset 24 equals CurrReq ends the wait in btnQuery_Click; notifications carrying
    ''' another request id leave it waiting.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim ReplyData As Byte()
        Dim ErrorDesc As String = ""

        ReplyData = UMSRouteObj.Fetch
        If UMSType = 1605 And GetNumber(ReplyData, 24, 4) = CurrReq Then
            ExitFlag = True
        End If

    End Sub
#End Region
#Region "Button Events"


    ''' <summary>
    ''' Sends one query, holds this handler in a DoEvents loop until ExitFlag is set, and then shows
    ''' the result. The three buttons are disabled for the whole wait because DoEvents lets other
    ''' click events run while this handler is still active. GridFillFlag is true for the same span.
    ''' </summary>
    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click

        GridFillFlag = True

        ' CurrReq is set before anything is sent so that UMSRouteObj_UMSArrived can match the
        ' completion notification to this request.
        CurrReq = PacketReplyId
        Dim SendData() As Byte
        Dim PacketSize As Int32
        Dim tmpRecArr() As Byte
        Dim RecData() As Byte
        Dim PacketFlag As Boolean

        Dim SymbolCode As String = ""
        Dim AssetCode As String = ""
        Dim AddUnderlying As String = "N"

        btnQuery.Enabled = False
        btnQrySel.Enabled = False
        btnClose.Enabled = False

        SendData = GetSendArr_New(PacketRequestId)

        ' SymbolCode is empty here, so the padded value is 25 spaces and the four bytes copied to
        ' offset 70 are spaces. Offset 74 receives the ASCII code of AddUnderlying, "N".
        tmpRecArr = System.Text.Encoding.UTF8.GetBytes(Trim$(SymbolCode) & Space(25 - (Trim$(SymbolCode).Length)))
        Array.Copy(tmpRecArr, 0, SendData, 70, 4)

        SendData(74) = Asc(Trim$(AddUnderlying))

        ' Me.Tag holds a Button as a non-array placeholder, and the loop below treats a byte array
        ' appearing in Me.Tag as a newly arrived chunk. SocketRcvArr is reset to empty so a reply
        ' from an earlier query cannot be mistaken for this one.
        Me.Tag = New Button
        SocketRcvArr = New Byte(-1) {}
        PacketSize = NIML_MsgBridge.DispatchMsg(SendData, PacketRequestId, PacketReplyId, Me, False, True)

        ' A return value equal to the request length means the whole request went out. Any other
        ' value is reported as a transmission error and nothing waits.
        If (PacketSize = SendData.Length) Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Clientwise Position (Delivery Contract) Query Sent, Waiting for Reply !")
            Timer1.Start()
            ExitFlag = False
            PacketFlag = False

            ' Each chunk found in Me.Tag is appended to RecData. For example, a first chunk of 100
            ' bytes and a second of 50 grow RecData to 150, with the second chunk copied at index
            ' 100. Timer1 is stopped while a chunk is handled and started again afterwards.
            ' DoEvents lets the callbacks run and change Me.Tag or ExitFlag.
            Do While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    Timer1.Stop()
                    tmpRecArr = Me.Tag
                    Me.Tag = New Button
                    If PacketFlag = False Then
                        ReDim Preserve RecData(tmpRecArr.GetLength(0) - 1)
                        Array.Copy(tmpRecArr, 0, RecData, 0, tmpRecArr.GetLength(0))
                    Else
                        ReDim Preserve RecData(RecData.GetLength(0) + tmpRecArr.GetLength(0) - 1)
                        Array.Copy(tmpRecArr, 0, RecData, RecData.GetLength(0) - tmpRecArr.GetLength(0), tmpRecArr.GetLength(0))
                    End If
                    PacketFlag = True
                    ' An accumulated total of exactly 72 bytes, the same 72 noted in FillGridData,
                    ' ends the wait without any notification.
                    If RecData.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                    Timer1.Start()
                End If
                Application.DoEvents()
            Loop
            Timer1.Stop()
            ' From here on the reply is taken from SocketRcvArr, not from the chunks gathered in
            ' the loop. An empty array counts as nothing received, which is reported as processed
            ' and leaves the grid unchanged.
            RecData = SocketRcvArr
            PacketFlag = IIf(RecData.Length = 0, False, True)

            NIML_MsgBridge.RemoveMsgNode(PacketReplyId)

            If PacketFlag Then
                ' UpdateFBStatus derives and displays the status from the reply bytes. On any
                ' result other than success, the grid is rebound to an empty sorted view so rows
                ' from an earlier query do not stay on screen.
                If UpdateFBStatus(lblReplyImage, lblReplyText, RecData) = eFBStatus.eFBStatus_Success Then
                    Call FillGridData(RecData)
                    Call ConfMainGrid()
                Else
                    tmpTable.Rows.Clear()
                    tmpDataView = New DataView(tmpTable)
                    tmpDataView.Sort = "GroupId,ClientCode,AssetCode,SeriesId"
                    MainGrid.Sheets(0).DataSource = tmpDataView
                    Call ConfMainGrid()
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Clientwise Position (Delivery Contract) Query Processed!")

            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' The buttons and GridFillFlag are restored after each of the success, failure and
        ' transmission-error outcomes above.
        btnQuery.Enabled = True
        btnQrySel.Enabled = True
        btnClose.Enabled = True
        GridFillFlag = False
    End Sub

#End Region
End Class
