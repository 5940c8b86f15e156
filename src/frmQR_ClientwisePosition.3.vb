' Sets up the client-wise position form when it loads. Load positions and colours the form,
' subscribes UMSRouteObj to message type 1605 in the shared message-bridge register, and builds
' the sixteen-column tmpTable that MainGrid displays. ConfMainGrid then labels, sizes, formats and
' locks MainGrid's columns by index, so its indices must follow the order in which Load adds
' tmpTable's columns. ConfSpreadGrid lays out SpreadGrid separately, with a second header row
' grouping current-spread, best-price and max-quantity figures. FillCmbGroupId reads the
' pipe-delimited DL_GROUPS.dat only when the trade id equals the trader member id, and both grids
' bind Tab and Escape to no action.
Imports System.IO
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class frmQR_ClientwisePosition
    Inherits System.Windows.Forms.Form

    Private Sub frmQR_ClientwisePosition_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Code Added on 24 March 2011
        Call Utility.setFormPosition(Me)

        'Code Added on 15 March 2011
        Call SetColor()

        Dim col As DataColumn = New DataColumn  'Code Added on 24 March 2011
        Dim row As DataRow

        ' The query-selection button is hidden for as long as this form is open; nothing in Load
        ' shows it again.
        btnQrySel.Visible = False       'Code Added on 24 March 2011

        'Code Added on 2 April 2011

        'Regstering thid window for UMSType  1605
        UMSRouteObj.RegisterUMSType(1605)

        'registering this route for 1605 messagetype response.
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' The order of these Columns.Add calls fixes each column's index: GroupId is 0, ClientCode
        ' 1 and so on up to RemQty at 15. ConfMainGrid refers to the grid only by those numbers,
        ' so inserting or moving a column here shifts every header, width and cell type there.
        col = New DataColumn
        col.ColumnName = "GroupId"
        col.DataType = System.Type.GetType("System.String")
        ' MaxLength on a string DataColumn is enforced by ADO.NET: assigning a GroupId longer than
        ' 10 characters to a row raises an ArgumentException instead of truncating it.
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ClientCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Symbol"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 40
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ProductCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 20
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "AssetCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 20
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Maturity"
        ' Maturity is typed DateTime, so rows must supply a date value or DBNull; a date given as
        ' text is converted by the DataRow and fails if it can't be parsed.
        col.DataType = System.Type.GetType("System.DateTime")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "CallPut"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "StrikePrice"
        ' StrikePrice is stored as text, so the grid's auto-sort orders it by character, not by
        ' value: for example "1000" sorts before "950" because '1' comes before '9'.
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 12
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "TotBuyQuantity"
        ' All quantity columns are Int32, so sums above 2147483647 can't be stored; the display
        ' cell types set in ConfMainGrid cap entry at 999999 as well.
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "BuyQuantity"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "TotSellQuantity"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "SellQuantity"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "NetQuantity"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "BlockedQty"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "SeriesId"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "RemQty"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        ' Binding makes tmpTable the grid's row source, so rows added to or removed from tmpTable
        ' show up in sheet 0 without copying.
        MainGrid.Sheets(0).DataSource = tmpTable
        ' Passing -1 as the column index applies the setting to every column, so the user can sort
        ' by clicking any header.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ' The initial sort is on column 0, GroupId, which ConfMainGrid hides; rows therefore
        ' arrive grouped by group id even though that column is not shown.
        MainGrid.Sheets(0).AutoSortColumn(0)

        ' The spread grid's columns, and its export table's (FillSpreadGrid and FillSpreadTbl fill them).
        Call ConfSpreadGrid()
        Call CreateSpreadTbl()

        ' Runs after the DataSource is set, so the header text, widths and cell types it sets
        ' apply to the bound columns; it keeps Columns.Count at 16 to match tmpTable.
        Call ConfMainGrid()

        LastCol = 0

        If MemberCd Is Nothing Then
            'Do Nothing
        Else
        End If
        Call FillCmbGroupId()

        ' Leaves the reply image and text in the success state with a prompt to press the Query
        ' button.
        Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Success, "Press Query Button !")

    End Sub

    ''' <summary>
    ''' Reads group ids from DL_GROUPS.dat under Init.PathStr. It does nothing unless the trade id
    ''' equals the trader member id, and nothing when the file is missing. The Function declares no
    ''' return type and has no Return statement, so it returns Nothing.
    ''' </summary>
    Function FillCmbGroupId()
        Dim PathStr As String
        Dim objStreamReader As StreamReader
        Dim strLine As String
        Dim GroupIdArr As New ArrayList
        PathStr = Init.PathStr + "\DL_GROUPS.dat"

        Dim GroupId As String
        Dim splitstr() As String

        Dim strTradeId As String    'variable to store tradeid stored within DL_Group.dat file
        Dim strTMemberId As String  'variable to store Trader member id stored within DL_Group.dat file
        ' IIf evaluates both branches before it chooses: the test server takes the TDef_ values
        ' and any other server type takes the Def_ values. The Object result is then converted to
        ' String.
        strTradeId = IIf(Init.ServerType = Init.eCurrEvnt.TEST_SERVER, Init.TDef_Trade_Id, Init.Def_Trade_Id)
        strTMemberId = IIf(Init.ServerType = Init.eCurrEvnt.TEST_SERVER, Init.TDef_Trad_Mem_Id, Init.Def_Trad_Mem_Id)

        ' Equal ids gate the whole read. For example, a trade id and a trader member id that are
        ' both "T1" read the file, while any mismatch skips straight to the end.
        If strTradeId = strTMemberId Then

            If File.Exists(PathStr) = True Then

                ' The reader is opened here and closed once the loop has read every line.
                objStreamReader = New StreamReader(PathStr)

                strLine = objStreamReader.ReadLine

                While strLine IsNot Nothing
                    ' Split always returns at least one element, so splitstr(0) exists on every
                    ' line. For "G01|C100|..." it is "G01"; a line with no '|' yields the whole
                    ' line.
                    splitstr = strLine.Split("|")

                    ' GroupId starts as Nothing, which VB string comparison treats as equal to an
                    ' empty string, so the first non-empty first field is taken. After the loop
                    ' GroupId holds the first field of the last line read.
                    If GroupId <> splitstr(0) Then
                        GroupId = splitstr(0)
                    End If

                    strLine = objStreamReader.ReadLine
                End While
                objStreamReader.Close()

            End If
        Else
        End If
    End Function

    Private Sub cmbClientType_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim PassCol As Integer

    End Sub

    ''' <summary>
    ''' Formats MainGrid's sixteen bound columns by index. It sets two-row spanned headers with
    ''' labels, widths and vertical centring, assigns number cell types to columns 8 to 13, hides
    ''' columns 0, 14 and 15, and locks every column.
    ''' </summary>
    Function ConfMainGrid()
        'Code Commented and Modified on 24 March 2011
        Dim Datecell As DateTimeCellType = New DateTimeCellType
        Dim NumericCell As NumberCellType = New NumberCellType
        Dim DecimalCell As NumberCellType = New NumberCellType
        Dim DecimalCellInt As NumberCellType = New NumberCellType
        Dim DecimalCellWoComma As NumberCellType = New NumberCellType
        Dim NumericCellWoComma As NumberCellType = New NumberCellType
        Dim DecimalCellLong As NumberCellType = New NumberCellType
        Dim k As Integer

        'Code Added on 15 March 2011
        Dim EscInputMap As InputMap = New InputMap
        ' Mapping Tab and Escape to SpreadActions.None in the WhenAncestorOfFocused map means the
        ' grid takes no action on either key while it or one of its children has focus.
        EscInputMap = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        EscInputMap.Put(New Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        EscInputMap = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        EscInputMap.Put(New Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' Only the number cell types below are assigned to columns; NumericCell and
        ' DecimalCellLong are given two decimal places and a ceiling of 999999999999.99.
        Datecell.DateTimeFormat = DateTimeFormat.ShortDate
        NumericCell.DecimalPlaces = 2
        NumericCell.MaximumValue = 999999999999.99
        DecimalCellLong.DecimalPlaces = 2   'Code Added on 25 March 2011
        DecimalCellLong.MaximumValue = 999999999999.99
        ' The four integer formats have the same settings, zero decimal places and a maximum of
        ' 999999; they differ only in which columns use them.
        DecimalCell.DecimalPlaces = 0
        DecimalCell.MaximumValue = 999999
        DecimalCellInt.DecimalPlaces = 0    'Code Added on 26 March 2011
        DecimalCellInt.MaximumValue = 999999
        DecimalCellWoComma.DecimalPlaces = 0
        DecimalCellWoComma.MaximumValue = 999999
        NumericCellWoComma.DecimalPlaces = 0
        NumericCellWoComma.MaximumValue = 999999
        With MainGrid.Sheets(0)
            ' Sixteen columns, one per tmpTable column and in the same order. Two header rows let
            ' each label span vertically.
            .Columns.Count = 16
            .ColumnHeader.RowCount = 2

            ' The arguments are row 0, column 0, two rows and one column, so each label below
            ' fills both header rows of its column.
            .Models.ColumnHeaderSpan.Add(0, 0, 2, 1)
            .ColumnHeader.Cells.Get(0, 0).Text = "Group Id"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(0).Width = 100
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center
            ' Group Id is hidden but still holds the key that Load sorted on.
            .Columns(0).Visible = False

            .Models.ColumnHeaderSpan.Add(0, 1, 2, 1)
            .ColumnHeader.Cells.Get(0, 1).Text = "Client Code"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(1).Width = 100
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center

            .Models.ColumnHeaderSpan.Add(0, 2, 2, 1)
            .ColumnHeader.Cells.Get(0, 2).Text = "Symbol"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(2).Width = 100
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center

            .Models.ColumnHeaderSpan.Add(0, 3, 2, 1)
            .ColumnHeader.Cells.Get(0, 3).Text = "Product Code"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(3).Width = 100
            .Columns(3).VerticalAlignment = CellVerticalAlignment.Center

            .Models.ColumnHeaderSpan.Add(0, 4, 2, 1)
            ' The "Underlying Code" label sits over the AssetCode column at index 4.
            .ColumnHeader.Cells.Get(0, 4).Text = "Underlying Code"
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 4).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(4).Width = 90
            .Columns(4).VerticalAlignment = CellVerticalAlignment.Center

            .Models.ColumnHeaderSpan.Add(0, 5, 2, 1)
            .ColumnHeader.Cells.Get(0, 5).Text = "Maturity"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 5).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(5).Width = 80
            .Columns(5).VerticalAlignment = CellVerticalAlignment.Center

            .Models.ColumnHeaderSpan.Add(0, 6, 2, 1)
            .ColumnHeader.Cells.Get(0, 6).Text = "Call/Put"
            .ColumnHeader.Cells(0, 6).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 6).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(6).Width = 50
            .Columns(6).VerticalAlignment = CellVerticalAlignment.Center

            .Models.ColumnHeaderSpan.Add(0, 7, 2, 1)
            .ColumnHeader.Cells.Get(0, 7).Text = "Strike Price"
            .ColumnHeader.Cells(0, 7).HorizontalAlignment = CellHorizontalAlignment.Right '11 April 2011
            .ColumnHeader.Cells(0, 7).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(7).Width = 110
            .Columns(7).VerticalAlignment = CellVerticalAlignment.Center

            .Models.ColumnHeaderSpan.Add(0, 8, 2, 1)
            .ColumnHeader.Cells.Get(0, 8).Text = "Total Buy Quantity"
            .ColumnHeader.Cells(0, 8).HorizontalAlignment = CellHorizontalAlignment.Right  'Code Added on 9 March 2011
            .ColumnHeader.Cells(0, 8).VerticalAlignment = CellVerticalAlignment.Center '23 March 2011
            .Columns.Get(8).Width = 120 '23 March 2011
            .Columns(8).VerticalAlignment = CellVerticalAlignment.Center
            ' Columns 8 and 9 use DecimalCell, 10 and 11 use DecimalCellInt, 12 uses
            ' DecimalCellWoComma and 13 uses NumericCellWoComma. All four show whole numbers up to
            ' 999999.
            .Columns(8).CellType = DecimalCell 'Code Added on 13 April 2011

            .Models.ColumnHeaderSpan.Add(0, 9, 2, 1)
            .ColumnHeader.Cells.Get(0, 9).Text = "Today's Buy Quantity"
            .ColumnHeader.Cells(0, 9).HorizontalAlignment = CellHorizontalAlignment.Right  'Code Added on 9 March 2011
            .ColumnHeader.Cells(0, 9).VerticalAlignment = CellVerticalAlignment.Center '23 March 2011
            .Columns.Get(9).Width = 120 '23 March 2011
            .Columns(9).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(9).CellType = DecimalCell 'Code Added on 13 April 2011

            .Models.ColumnHeaderSpan.Add(0, 10, 2, 1)
            .ColumnHeader.Cells.Get(0, 10).Text = "Total Sell Quantity"
            .ColumnHeader.Cells(0, 10).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 10).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(10).Width = 120
            .Columns(10).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(10).CellType = DecimalCellInt 'Code Added on 13 April 2011

            .Models.ColumnHeaderSpan.Add(0, 11, 2, 1)
            .ColumnHeader.Cells.Get(0, 11).Text = "Today's Sell Quantity"
            .ColumnHeader.Cells(0, 11).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 11).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(11).Width = 120
            .Columns(11).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(11).CellType = DecimalCellInt 'Code Added on 13 April 2011

            .Models.ColumnHeaderSpan.Add(0, 12, 2, 1)
            .ColumnHeader.Cells.Get(0, 12).Text = "Net Quantity"
            .ColumnHeader.Cells(0, 12).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 12).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(12).Width = 120
            .Columns(12).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(12).CellType = DecimalCellWoComma 'Code Added on 13 April 2011

            .Models.ColumnHeaderSpan.Add(0, 13, 2, 1)
            .ColumnHeader.Cells.Get(0, 13).Text = "Blocked Quantity"
            .ColumnHeader.Cells(0, 13).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 13).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(13).Width = 120
            .Columns(13).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(13).CellType = NumericCellWoComma 'Code Added on 13 April 2011

            'Code Added on 31 Oct 2011
            .ColumnHeader.Cells.Get(0, 14).Text = "SeriesId"
            ' SeriesId and RemQty get header text but no span and stay hidden; their values still
            ' sit in each bound row.
            .Columns(14).Visible = False

            'Code Added On 08 Sep 2011
            '********************************
            .ColumnHeader.Cells.Get(0, 15).Text = "RemQty"
            .Columns(15).Visible = False
            '********************************

            For k = 0 To .Columns.Count - 1
                ' Each column's data alignment is copied from header row 1, the lower header row,
                ' not from row 0 where the labels above set theirs.
                .Columns.Get(k).Locked = True           'Code Added on 15 March 2011
                .Columns.Get(k).HorizontalAlignment = .ColumnHeader.Cells.Get(1, k).HorizontalAlignment
            Next k
        End With

        With MainGrid.Sheets(0)
            'Code Added on 21 July 2011
            .Columns.Get(0).Locked = True
            ' This list leaves out columns 1, 8, 10, 14 and 15, but the loop above has already
            ' locked every column. To make one of them editable, that loop has to change as well.
            .Columns.Get(2).Locked = True
            .Columns.Get(3).Locked = True
            .Columns.Get(4).Locked = True
            .Columns.Get(5).Locked = True
            .Columns.Get(6).Locked = True
            .Columns.Get(7).Locked = True
            .Columns.Get(9).Locked = True
            .Columns.Get(11).Locked = True
            .Columns.Get(12).Locked = True
            .Columns.Get(13).Locked = True

        End With
    End Function

    'Code Added on 07 May 2007 
    Function ConfSpreadGrid()
        'View Declaration

        'Code Commented and Modified on 24 March 2011
        Dim NumericCell As NumberCellType = New NumberCellType
        ' SpreadGrid uses three number formats: NumericCell for quantities (whole numbers up to
        ' 999999), and NumericCell1 and NumericCell2 for prices and profit per unit, both with two
        ' decimals up to 999999999999.99.
        Dim NumericCell1 As NumberCellType = New NumberCellType
        Dim NumericCell2 As NumberCellType = New NumberCellType
        Dim i As Integer

        'Code Added on 15 March 2011
        Dim EscInputMap As InputMap = New InputMap
        ' As in MainGrid, Tab and Escape are bound to no action while the grid or one of its
        ' children has focus.
        EscInputMap = SpreadGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        EscInputMap.Put(New Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        EscInputMap = SpreadGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        EscInputMap.Put(New Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        NumericCell.DecimalPlaces = 0
        NumericCell.MaximumValue = 999999
        NumericCell1.DecimalPlaces = 2 '06 April 2011
        NumericCell1.MaximumValue = 999999999999.99
        NumericCell2.DecimalPlaces = 2
        NumericCell2.MaximumValue = 999999999999.99
        With SpreadGrid.Sheets(0)
            ' This grid is not bound here. It has sixteen columns and two header rows; columns 13
            ' to 15 are hidden further down.
            .Columns.Count = 16
            .ColumnHeader.RowCount = 2

            .Models.ColumnHeaderSpan.Add(0, 0, 2, 1)
            .ColumnHeader.Cells.Get(0, 0).Text = "Group Id"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            ' Column 0 is hidden like Group Id in MainGrid, and the visible columns are narrower
            ' than MainGrid's.
            .Columns.Get(0).Width = 65
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Visible = False

            .Models.ColumnHeaderSpan.Add(0, 1, 2, 1)
            .ColumnHeader.Cells.Get(0, 1).Text = "Client Code"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(1).Width = 60
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center

            .Models.ColumnHeaderSpan.Add(0, 2, 2, 1)
            .ColumnHeader.Cells.Get(0, 2).Text = "Badla Type"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(2).Width = 42
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center

            .Models.ColumnHeaderSpan.Add(0, 3, 2, 1)
            .ColumnHeader.Cells.Get(0, 3).Text = "Near Month Series"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(3).Width = 120
            .Columns(3).VerticalAlignment = CellVerticalAlignment.Center

            .Models.ColumnHeaderSpan.Add(0, 4, 2, 1)
            .ColumnHeader.Cells.Get(0, 4).Text = "Far Month Series"
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 4).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(4).Width = 120
            .Columns(4).VerticalAlignment = CellVerticalAlignment.Center

            ' Add(0, 5, 1, 2) covers one row and two columns, so "Current Spread" in row 0 sits
            ' above columns 5 and 6. Their own labels, Quantity and Price, go in row 1.
            .Models.ColumnHeaderSpan.Add(0, 5, 1, 2)
            .ColumnHeader.Cells.Get(0, 5).Text = "Current Spread"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = CellHorizontalAlignment.Center

            ' Row-1 labels exist only for grouped columns 5 to 12; columns 0 to 4 fill both header
            ' rows with their span.
            .ColumnHeader.Cells.Get(1, 5).Text = "Quantity" 'Code Added on 8 March 2011
            .ColumnHeader.Cells(1, 5).HorizontalAlignment = CellHorizontalAlignment.Right  'Code Added on 8 March 2011
            .ColumnHeader.Cells(1, 5).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(5).Width = 62
            .Columns(5).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(5).CellType = NumericCell

            .ColumnHeader.Cells.Get(1, 6).Text = "Price"
            .ColumnHeader.Cells(1, 6).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(1, 6).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(6).Width = 80
            .Columns(6).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(6).CellType = NumericCell1

            ' "Best Price" covers columns 7, 8 and 9: Quantity, Price and Profit/Unit.
            .Models.ColumnHeaderSpan.Add(0, 7, 1, 3)
            .ColumnHeader.Cells.Get(0, 7).Text = "Best Price"
            .ColumnHeader.Cells(0, 7).HorizontalAlignment = CellHorizontalAlignment.Center

            .ColumnHeader.Cells.Get(1, 7).Text = "Quantity"
            .ColumnHeader.Cells(1, 7).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(1, 7).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(7).Width = 60
            .Columns(7).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(7).CellType = NumericCell

            .ColumnHeader.Cells.Get(1, 8).Text = "Price"
            .ColumnHeader.Cells(1, 8).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(1, 8).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(8).Width = 62
            .Columns(8).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(8).CellType = NumericCell2

            .ColumnHeader.Cells.Get(1, 9).Text = "Profit/Unit"
            .ColumnHeader.Cells(1, 9).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(1, 9).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(9).Width = 70
            .Columns(9).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(9).CellType = NumericCell2

            ' "Max Quantity" covers columns 10, 11 and 12, which have the same three sub-labels as
            ' Best Price.
            .Models.ColumnHeaderSpan.Add(0, 10, 1, 3)
            .ColumnHeader.Cells.Get(0, 10).Text = "Max Quantity"
            .ColumnHeader.Cells(0, 10).HorizontalAlignment = CellHorizontalAlignment.Center

            .ColumnHeader.Cells.Get(1, 10).Text = "Quantity"
            .ColumnHeader.Cells(1, 10).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(1, 10).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(10).Width = 60
            .Columns(10).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(10).CellType = NumericCell

            .ColumnHeader.Cells.Get(1, 11).Text = "Price"
            .ColumnHeader.Cells(1, 11).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(1, 11).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(11).Width = 62
            .Columns(11).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(11).CellType = NumericCell2

            .ColumnHeader.Cells.Get(1, 12).Text = "Profit/Unit"
            .ColumnHeader.Cells(1, 12).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(1, 12).VerticalAlignment = CellVerticalAlignment.Center
            .Columns.Get(12).Width = 70
            .Columns(12).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(12).CellType = NumericCell2
            ' Columns 13 to 15 have no header text or cell type and are only hidden.
            .Columns(13).Visible = False
            .Columns(14).Visible = False
            .Columns(15).Visible = False

            ' Columns 5 to 12 take the Right alignment set on their row-1 header cells, so their
            ' numbers right-align. Columns 0 to 4 take whatever alignment their row-1 cells have,
            ' since none is set for them here. Every column is locked, so the grid is read-only.
            For i = 0 To .Columns.Count - 1
                .Columns.Get(i).Locked = True       'Code Added on 15 March 2011
                .Columns.Get(i).HorizontalAlignment = .ColumnHeader.Cells.Get(1, i).HorizontalAlignment
            Next i

        End With
    End Function

End Class
