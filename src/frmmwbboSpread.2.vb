' Sets up the SellGrid spread control as a five-row, six-column table of bid and offer quantities
' and prices. Tab and Escape are mapped to no action while the grid has focus. Each visible column
' gets its own numeric cell type, width and bottom alignment, and the first four columns get white
' text on blue. The two remaining-quantity columns are titled but hidden. The method ends by
' calling Utility.SetGridRow on the grid with row 0.
Imports System.Math
Imports FarPoint.Win.Spread.CellType

Partial Public Class frmMWBBOSpread
    Inherits System.Windows.Forms.Form

#Region "General Functions"
    ''' <summary>
    ''' Declared as a Function with no return type and no Return statement, so callers always
    ''' receive Nothing; it runs only for its effect on SellGrid.
    ''' </summary>
    Public Function ConfSellGrid()

        ' Each column gets its own cell type. obj and objDecPriceNc1 are set up the same way:
        ' whole numbers up to 999999 for the two quantity columns.
        Dim obj As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim objDecPriceNc As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim objPriceNc As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim objDecPriceNc1 As New FarPoint.Win.Spread.CellType.NumberCellType

        Dim InMap As New FarPoint.Win.Spread.InputMap
        ' In the WhenFocused input map, Tab is mapped to SpreadActions.None, so the grid takes no
        ' action for that key while it has focus.
        InMap = SellGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
        InMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        InMap = SellGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
        ' The same focused input map also maps Escape to no action.
        InMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        With objDecPriceNc
            .DecimalPlaces = 2
            .ShowSeparator = True
            ' The maximum allows 12 integer digits plus 2 decimals, shown with thousands
            ' separators.
            .MaximumValue = 999999999999.99
        End With
        With objPriceNc
            .DecimalPlaces = 2
            .ShowSeparator = True
            .MaximumValue = 999999999999.99
        End With
        With obj
            .DecimalPlaces = 0
            .MaximumValue = 999999
        End With

        With objDecPriceNc1
            .DecimalPlaces = 0
            .MaximumValue = 999999
        End With


        Dim Sheets As FarPoint.Win.Spread.SheetView = SellGrid.Sheets(0)
        Dim i As Integer

        ' Rows 0 to 4 match the five rows set below, and only columns 0 to 3 are coloured. The two
        ' hidden columns keep their default colours.
        For i = 0 To 4
            Sheets.Cells(i, 0).BackColor = Color.Blue
            Sheets.Cells(i, 0).ForeColor = Color.White
            Sheets.Cells(i, 1).BackColor = Color.Blue
            Sheets.Cells(i, 1).ForeColor = Color.White
            Sheets.Cells(i, 3).BackColor = Color.Blue
            Sheets.Cells(i, 3).ForeColor = Color.White
            Sheets.Cells(i, 2).BackColor = Color.Blue
            Sheets.Cells(i, 2).ForeColor = Color.White
        Next i

        ' One header row holds the column titles, so each title is written to header row 0.
        Sheets.ColumnHeader.RowCount = 1
        Sheets.ColumnCount = 6
        Sheets.RowCount = 5


        Sheets.ColumnHeader.Cells(0, 0).Text = "Bid Qty"
        Sheets.ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Sheets.ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
        ' Quantity columns are 40 wide and price columns are 100 wide.
        Sheets.Columns(0).Width = 40
        Sheets.Columns(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
        Sheets.Columns(0).CellType = obj
        Sheets.ColumnHeader.Cells(0, 1).Text = "Bid Price"
        Sheets.ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Sheets.ColumnHeader.Cells(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
        Sheets.Columns(1).Width = 100
        Sheets.Columns(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
        Sheets.Columns(1).CellType = objDecPriceNc
        Sheets.ColumnHeader.Cells(0, 2).Text = "Offer Price"
        Sheets.ColumnHeader.Cells(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Sheets.ColumnHeader.Cells(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
        Sheets.Columns(2).Width = 100
        Sheets.Columns(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
        Sheets.Columns(2).CellType = objPriceNc
        Sheets.ColumnHeader.Cells(0, 3).Text = "Offer Qty"
        Sheets.ColumnHeader.Cells(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Sheets.ColumnHeader.Cells(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
        Sheets.Columns(3).Width = 40
        Sheets.Columns(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
        Sheets.Columns(3).CellType = objDecPriceNc1
        Sheets.ColumnHeader.Cells(0, 4).Text = "Rem Bid Qty"
        ' Columns 4 and 5 have titles but stay hidden, so the user sees only the first four
        ' columns.
        Sheets.Columns(4).Visible = False
        Sheets.ColumnHeader.Cells(0, 5).Text = "Rem Offer Qty"
        Sheets.Columns(5).Visible = False

        ' Only the local reference is cleared. The sheet stays in SellGrid with its settings.
        Sheets = Nothing

        ' Called last, after the sheet has its final row and column counts.
        Utility.SetGridRow(SellGrid, 0)

    End Function
#End Region

End Class
