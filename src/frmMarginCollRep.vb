' Shows a per-client margin report in a Spread grid. A request packet goes out through the message
' bridge, and the reply bytes are decoded record by record into a DataTable that is bound to the
' grid. btnRefresh_Click sends the request and spins on Application.DoEvents until ExitFlag is
' set. UMSRouteObj_UMSArrived sets it when a matching reply notice arrives, and Cancel and form
' closing set it too. FillGridData rebuilds tmpTable, so ConfMainGrid must run again afterwards to
' restore headers, formats and hidden columns. Typing in the grid runs an incremental prefix
' search on the active column, and the export handlers copy tmpTable, append a total row and keep
' only the five visible columns.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Text

Public Class frmMarginCollRep
	''' <summary>
	''' Declared WithEvents so that UMSRouteObj_UMSArrived is wired to it. It is added to the
	''' bridge's route register in Load and removed in FormClosing, so notices only reach this form
	''' while it is open.
	''' </summary>
	Public WithEvents UMSRouteObj As New UMSRoute
	''' <summary>
	''' Backing table for the grid. Its column order must match cMainGrid, because the key-press
	''' search maps the grid's active column index straight to a column of this table. FillGridData
	''' replaces this reference with a sorted copy.
	''' </summary>
	Dim tmpTable As New DataTable
	''' <summary>
	''' Column of the cell last entered. MainGrid_LeaveCell compares against it to decide when the
	''' type-ahead search text must be cleared.
	''' </summary>
	Dim LastCol As Integer
	Dim tmpMastCode As String
	''' <summary>
	''' Used as the entry name and in the message text handed to the export form.
	''' </summary>
	Dim FormName As String = "Margin Utilization - MTM Reporting"
	Dim tmpChange As Boolean
	''' <summary>
	''' Stop flag for the busy-wait loop in btnRefresh_Click. Cancel, FormClosing and a matching
	''' reply notice set it, so closing the form while a query is pending also ends the loop.
	''' </summary>
	Dim ExitFlag As Boolean
	''' <summary>
	''' Request and reply packet ids passed to DispatchMsg. The reply id is also compared against
	''' the notice body in UMSRouteObj_UMSArrived and is used to remove the pending node after the
	''' wait.
	''' </summary>
	Dim PacketRequestId As Integer = 1463
	Dim PacketReplyId As Integer = 1563

	''' <summary>
	''' Sets ExitFlag before closing so that a refresh still waiting for its reply stops spinning.
	''' </summary>
	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		ExitFlag = True
		Close()
	End Sub

#Region "Form Events"
	''' <summary>
	''' Releases the route object from the bridge register so no further notices are raised on a
	''' closed form, and saves the window position.
	''' </summary>
	Private Sub frmMarginCollRep_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		ExitFlag = True
		Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
		getFormPosition(Me)
	End Sub
	''' <summary>
	''' Escape closes the form. ConfMainGrid maps Escape to no action inside the grid, so the grid
	''' does not act on that key itself.
	''' </summary>
	Private Sub frmMarginCollRep_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Select Case e.KeyCode
			Case Keys.Escape
				Me.Close()
		End Select
	End Sub

	''' <summary>
	''' Order matters here: the route object is registered for notice type 1605 before the table is
	''' built and bound, and ConfMainGrid runs only after DataSource is set, so the column settings
	''' apply to the bound columns.
	''' </summary>
	Private Sub frmMarginCollRep_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		Call setFormPosition(Me)

		Dim tmpCol As DataColumn = New DataColumn

		SetColor()

		TextBox1.Text = ""

		' 1605 is the notice type that UMSRouteObj_UMSArrived checks before it looks at the reply
		' id.
		UMSRouteObj.RegisterUMSType(1605)

		Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' The three text columns come first, capped at 25, 15 and 10 characters. The order in
        ' which columns are added here defines the indexes listed in cMainGrid.
        tmpCol = New DataColumn
        tmpCol.ColumnName = "ClientCode"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 25
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ClientType"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 15
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "GroupId"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        '"MTM Margin"
        tmpCol = New DataColumn
        ' The nine amount columns are Decimal. FillGridData computes Double values and stores them
        ' into these columns.
        tmpCol.ColumnName = "MTMMargin"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        '"MTM Collection"
        tmpCol = New DataColumn
        tmpCol.ColumnName = "MTMCollection"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        '"MTM Shortages"
        tmpCol = New DataColumn
        tmpCol.ColumnName = "MTMShortages"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        '"Initial Margin"
        tmpCol = New DataColumn
        tmpCol.ColumnName = "InitialMargin"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        '"Initial Margin Collection"
        tmpCol = New DataColumn
        tmpCol.ColumnName = "InitMarginColl"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        '"Initial Margin Shortages"
        tmpCol = New DataColumn
        tmpCol.ColumnName = "InitMarginShort"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        '"Premium Margin"
        tmpCol = New DataColumn
        tmpCol.ColumnName = "PremiumMargin"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        '"Premium Collection"
        tmpCol = New DataColumn
        tmpCol.ColumnName = "PremiumColl"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        '"Premium Shortages"
        tmpCol = New DataColumn
        tmpCol.ColumnName = "PremiumShortages"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

		' The grid takes its columns from the table, so ConfMainGrid is called afterwards to set
		' headers, widths, number formats and visibility on those columns.
		MainGrid.Sheets(0).DataSource = tmpTable
		ConfMainGrid()

		' Starts the search-reset tracking at the first column, which is the client code column.
		LastCol = 0
	End Sub
	''' <summary>
	''' Byte offsets into the reply header. Each field starts at the listed offset, and the text
	''' fields span up to the next one: RepText is read as 40 bytes, and MemberCode and TraderCode
	''' as 7 bytes each.
	''' </summary>
	Enum FldReply
		MsgType = 0
		MsgTag = 4
		RepCode = 8
		RepText = 12
		MemberCode = 52
		TraderCode = 59
		IntMargBankHigh = 66
		IntMargBankLow = 70
		MTMmarginBankHigh = 74
		MTMmarginBankLow = 78
		PremBankHigh = 82
		PremBankLow = 86
		''' <summary>
		''' Offset of the 2-byte record count, which is also passed to GetDLRows to get the number
		''' of records to decode.
		''' </summary>
		Count = 92
        ''' <summary>
        ''' Size of the reply header, and so the offset of the first detail record. It is also the
        ''' header size added at each packet boundary.
        ''' </summary>
        TotSize = 96
        ''' <summary>
        ''' Records per packet. After every sixth record, FillGridData moves the offset to the next
        ''' packet's first record instead of continuing in a straight line.
        ''' </summary>
        PacketRepCount = 6
	End Enum

	'0  4 byte, Group Id 4
	'4  4 byte, MTM Margin 4 in High Low order
	'8  4 byte, MTM Margin 4 in High Low order
	'12 4 byte, MTM Collection 4 in High Low order
	'16 4 byte, MTM Collection 4 in High Low order
	'20 4 byte, Initial Margin 4 in High Low order
	'24 4 byte, Initial Margin 4 in High Low order
	'28 4 byte, Initial Margin Collection 4 in High Low order
	'32 4 byte, Initial Margin Collection 4 in High Low order
	'36 4 byte, Premium Margin 4 in High Low order
	'40 4 byte, Premium Margin 4 in High Low order
	'44 4 byte Premium Collection 4 in High Low order
	'48 4 byte Premium Collection 4 in High Low order
	'52 12 byte Entity Code 
	'64 1 byte Entity Type

	Enum FldReplyDet
		''' <summary>
		''' Offsets inside one 68-byte detail record, relative to the record's start. Amounts are
		''' split into a high part and a low part of 4 bytes each, which FillGridData joins as high
		''' × 10,000,000 + low after dividing each by 10.
		''' </summary>
		GroupId = 0
		MTMMarginHigh = 4
		MTMMarginLow = 8
		MTMCollHigh = 12
		MTMCollLow = 16
		IntMarginHigh = 20
		IntMarginLow = 24
		IntMarginCollHigh = 28
		IntMarginCollLow = 32
		PremiumHigh = 36
		PremiumLow = 40
		PremiumCollHigh = 44
		PremiumCollLow = 48
		EntityCode = 52
		EntityType = 64
		''' <summary>
		''' Stride from one record to the next within a packet.
		''' </summary>
		TotSize = 68
	End Enum

	''' <summary>
	''' Grid column indexes. They match the order in which Load adds the columns to tmpTable, and
	''' MainGrid_KeyPress relies on that match.
	''' </summary>
	Enum cMainGrid
		ClientCode = 0
		ClientType = 1
		GroupId = 2
		MTMmargin = 3
		MTMCollection = 4
		MTMShortages = 5
		InitialMargin = 6
		InitMarginColl = 7
		InitMarginShort = 8
		PremiumMargin = 9
		PremiumColl = 10
        PremiumShortages = 11
        TotCols = 12
	End Enum

	''' <summary>
	''' Reapplies the full layout of the grid. It must be called after every rebind of the sheet's
	''' DataSource and after grouping changes, since those produce columns without these settings.
	''' Only Client Code, Client Type, Group ID, MTM Margin and Initial Margin are left visible.
	''' </summary>
	Function ConfMainGrid()

		Dim cQtyCell As New NumberCellType
		Dim cDeltaCell As New NumberCellType
		Dim NumberFormat As New NumberCellType
		Dim cMTMColl As New NumberCellType
		Dim cMTMShort As New NumberCellType
		Dim cIMColl As New NumberCellType
		Dim cIMShort As New NumberCellType
		Dim cPremColl As New NumberCellType
		Dim cPremShort As New NumberCellType
		Dim im As New InputMap

		' Tab and Escape are bound to no action within the grid, so Tab does not move between
		' cells and Escape is left to the form's own KeyDown handler.
		im = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
		im.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)

		im = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
		im.Put(New Keystroke(Keys.Escape, Keys.None), SpreadActions.None)

		' Every amount column gets two decimals and a comma separator. Because all nine cell types
		' share that format, the cell type assigned to a column does not change how it is
		' displayed.
		cQtyCell.DecimalPlaces = 2
		cQtyCell.MaximumValue = 999999999999
		cQtyCell.ShowSeparator = True
		cQtyCell.Separator = ","

		cDeltaCell.DecimalPlaces = 2
		cDeltaCell.MaximumValue = 999999999999
		cDeltaCell.ShowSeparator = True
		cDeltaCell.Separator = ","

		NumberFormat.DecimalPlaces = 2
		NumberFormat.MaximumValue = 999999999999
		NumberFormat.ShowSeparator = True
		NumberFormat.Separator = ","

		cMTMColl.DecimalPlaces = 2
		cMTMColl.MaximumValue = 999999999999
		cMTMColl.ShowSeparator = True
		cMTMColl.Separator = ","

		cMTMShort.DecimalPlaces = 2
		cMTMShort.MaximumValue = 999999999999
		cMTMShort.ShowSeparator = True
		cMTMShort.Separator = ","

		cIMColl.DecimalPlaces = 2
		cIMColl.MaximumValue = 999999999999
		cIMColl.ShowSeparator = True
		cIMColl.Separator = ","

		cIMShort.DecimalPlaces = 2
		cIMShort.MaximumValue = 999999999999
		cIMShort.ShowSeparator = True
		cIMShort.Separator = ","

		cPremColl.DecimalPlaces = 2
		cPremColl.ShowSeparator = True
		cPremColl.Separator = ","

		cPremShort.DecimalPlaces = 2
		cPremShort.MaximumValue = 999999999999
		cPremShort.ShowSeparator = True
		cPremShort.Separator = ","

		' One header row. Text columns are left-aligned and amount columns are right-aligned, so
		' the header lines up with the numbers below it.
		With MainGrid.Sheets(0)
			.ColumnHeader.RowCount = 1
			'"Client Code"
			.ColumnHeader.Cells(0, cMainGrid.ClientCode).Text = "Client Code"
			.ColumnHeader.Cells(0, cMainGrid.ClientCode).HorizontalAlignment = CellHorizontalAlignment.Left

            .ColumnHeader.Cells(0, cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientCode).Width = 250
            .Columns(cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center

			'"Client Type"
			.ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
			.ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = CellHorizontalAlignment.Left

            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.ClientType).Width = 85
            .Columns(cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center

			'"Group ID"
			.ColumnHeader.Cells(0, cMainGrid.GroupId).Text = "Group ID"
			.ColumnHeader.Cells(0, cMainGrid.GroupId).HorizontalAlignment = CellHorizontalAlignment.Left

            .ColumnHeader.Cells(0, cMainGrid.GroupId).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.GroupId).Width = 100
            .Columns(cMainGrid.GroupId).VerticalAlignment = CellVerticalAlignment.Center

			'"MTM Margin"
			.ColumnHeader.Cells(0, cMainGrid.MTMmargin).Text = "MTM Margin"
			.ColumnHeader.Cells(0, cMainGrid.MTMmargin).HorizontalAlignment = CellHorizontalAlignment.Right

            .ColumnHeader.Cells(0, cMainGrid.MTMmargin).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.MTMmargin).Width = 110
            .Columns(cMainGrid.MTMmargin).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.MTMmargin).CellType = cQtyCell

			'"MTM Collection"
			.ColumnHeader.Cells(0, cMainGrid.MTMCollection).Text = "MTM Collection"
			.ColumnHeader.Cells(0, cMainGrid.MTMCollection).HorizontalAlignment = CellHorizontalAlignment.Right

            .ColumnHeader.Cells(0, cMainGrid.MTMCollection).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.MTMCollection).Width = 110
            .Columns(cMainGrid.MTMCollection).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.MTMCollection).CellType = cDeltaCell
            ' MTM Collection is hidden, and so are the five columns after MTM Shortages except
            ' Initial Margin. They still hold data in tmpTable, but the export handlers drop them.
            .Columns(cMainGrid.MTMCollection).Visible = False

            '"MTM Shortages"
			.ColumnHeader.Cells(0, cMainGrid.MTMShortages).Text = "MTM Shortages"
			.ColumnHeader.Cells(0, cMainGrid.MTMShortages).HorizontalAlignment = CellHorizontalAlignment.Right

            .ColumnHeader.Cells(0, cMainGrid.MTMShortages).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.MTMShortages).Width = 110
            .Columns(cMainGrid.MTMShortages).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.MTMShortages).CellType = NumberFormat
            .Columns(cMainGrid.MTMShortages).Visible = False

            '"Initial Margin"
			.ColumnHeader.Cells(0, cMainGrid.InitialMargin).Text = "Initial Margin"
			.ColumnHeader.Cells(0, cMainGrid.InitialMargin).HorizontalAlignment = CellHorizontalAlignment.Right

            .ColumnHeader.Cells(0, cMainGrid.InitialMargin).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.InitialMargin).Width = 110
            .Columns(cMainGrid.InitialMargin).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.InitialMargin).CellType = cMTMColl

            '"Initial Margin Collection"
			.ColumnHeader.Cells(0, cMainGrid.InitMarginColl).Text = "Initial Margin Collection"
			.ColumnHeader.Cells(0, cMainGrid.InitMarginColl).HorizontalAlignment = CellHorizontalAlignment.Right

            .ColumnHeader.Cells(0, cMainGrid.InitMarginColl).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.InitMarginColl).Width = 110

            .Columns(cMainGrid.InitMarginColl).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.InitMarginColl).CellType = cMTMShort
            .Columns(cMainGrid.InitMarginColl).Visible = False

            '"Initial Margin Shortages"
			.ColumnHeader.Cells(0, cMainGrid.InitMarginShort).Text = "Initial Margin Shortages"
			.ColumnHeader.Cells(0, cMainGrid.InitMarginShort).HorizontalAlignment = CellHorizontalAlignment.Right

            .ColumnHeader.Cells(0, cMainGrid.InitMarginShort).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.InitMarginShort).Width = 110

            .Columns(cMainGrid.InitMarginShort).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.InitMarginShort).CellType = cIMColl
            .Columns(cMainGrid.InitMarginShort).Visible = False

            '"Premium Margin"
			.ColumnHeader.Cells(0, cMainGrid.PremiumMargin).Text = "Premium Margin"
			.ColumnHeader.Cells(0, cMainGrid.PremiumMargin).HorizontalAlignment = CellHorizontalAlignment.Right

            .ColumnHeader.Cells(0, cMainGrid.PremiumMargin).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.PremiumMargin).Width = 110
            .Columns(cMainGrid.PremiumMargin).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.PremiumMargin).CellType = cIMShort
            .Columns(cMainGrid.PremiumMargin).Visible = False

            '"Premium Collection"
			.ColumnHeader.Cells(0, cMainGrid.PremiumColl).Text = "Premium Collection"
			.ColumnHeader.Cells(0, cMainGrid.PremiumColl).HorizontalAlignment = CellHorizontalAlignment.Right

            .ColumnHeader.Cells(0, cMainGrid.PremiumColl).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.PremiumColl).Width = 110
            .Columns(cMainGrid.PremiumColl).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.PremiumColl).CellType = cPremColl
            .Columns(cMainGrid.PremiumColl).Visible = False

            '"Premium Shortages"
			.ColumnHeader.Cells(0, cMainGrid.PremiumShortages).Text = "Premium Shortages"
			.ColumnHeader.Cells(0, cMainGrid.PremiumShortages).HorizontalAlignment = CellHorizontalAlignment.Right

            .ColumnHeader.Cells(0, cMainGrid.PremiumShortages).VerticalAlignment = CellVerticalAlignment.Center
			.Columns(cMainGrid.PremiumShortages).Width = 110
            .Columns(cMainGrid.PremiumShortages).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.PremiumShortages).CellType = cPremShort
            .Columns(cMainGrid.PremiumShortages).Visible = False

        End With
        ' Called last so that it acts on the finished column layout.
        SetGridRow(MainGrid, 0)
    End Function

	''' <summary>
	''' Recomputes both footer totals over the rows the auto-filter keeps. For example, with rows of
	''' 100 and -40 MTM and the second row filtered out, lblTotalMTM shows "100.00".
	''' </summary>
	Private Sub MainGrid_AutoFilteredColumn(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.AutoFilteredColumnEventArgs) Handles MainGrid.AutoFilteredColumn
		Dim TotalMTM As Double = 0
		Dim TotalIM As Double = 0
		Dim i As Integer
		With MainGrid.Sheets(0)
			For i = 0 To .RowCount - 1
				If Not .RowFilter.IsRowFilteredOut(i) Then
					' The cell values are Decimal and are added into Doubles through late binding.
					' Every row that FillGridData adds has both columns set, so no null is met.
					TotalMTM += .Cells(i, cMainGrid.MTMmargin).Value		'MTM Margin
                    TotalIM += .Cells(i, cMainGrid.InitialMargin).Value     'Initial Margin
                End If
			Next
		End With
		' The pattern has no thousands separator and keeps at least one integer digit: 1234.5
		' shows as "1234.50" and 0 shows as "0.00".
		lblTotalMTM.Text = Format(TotalMTM, "###########0.00")
		lblTotalIM.Text = Format(TotalIM, "###########0.00")
	End Sub

	''' <summary>
	''' Ctrl+F opens the grid's search dialog on the active sheet with an empty search string.
	''' </summary>
	Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MainGrid.KeyDown
		If e.Control And e.KeyCode = Keys.F Then
			MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
		End If
	End Sub
	''' <summary>
	''' Type-ahead search. Each key press extends or shortens lblSearch.Text, and the first matching
	''' row in the active column becomes the active row. A character that leads to no match is
	''' removed again, so the search text always keeps at least one match once it has one.
	''' </summary>
	Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
		Dim FoundRow As Integer
		Dim FoundCol As Integer
		Dim tmpRows() As DataRow
		Dim tmpCol As String

		' Maps the grid's active column index to a table column by position. This only works while
		' the grid columns and the tmpTable columns stay in the same order.
		tmpCol = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

		Select Case e.KeyChar
			' Backspace removes one character and searches again with the shorter text. When
			' lblSearch is already empty, it does nothing.
			Case ChrW(Keys.Back)
				If lblSearch.Text.Length > 0 Then
					lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
					If tmpTable.Columns(tmpCol).DataType.Name = "String" Then
						' For text columns, DataTable.Select finds values starting with the
						' prefix, sorted ascending. The first one is then searched for as a whole
						' value. For example, typing "AB" over "ABC" and "ABA" selects "ABA" and
						' jumps to that row.
						tmpRows = tmpTable.Select(tmpCol & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpCol & " Asc")

						If tmpRows.Length > 0 Then
							MainGrid.Search(0, tmpRows(0)(tmpCol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, FoundRow, FoundCol)
							MainGrid.Sheets(0).ActiveRowIndex = FoundRow
						End If

					Else
						' Number columns cannot use LIKE, so the grid's own search looks for the
						' typed text in the active column only, from row 0 to the last row.
						' FoundRow is -1 when nothing is found.
						MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, FoundRow, FoundCol)
						If Not FoundRow = -1 Then
							MainGrid.Sheets(0).ActiveRowIndex = FoundRow
						End If
					End If
				End If
			Case Else
				' Any other character is appended first and then tested. KeyChar is appended
				' as-is, so control characters also end up in the search text.
				lblSearch.Text = lblSearch.Text & e.KeyChar

				If tmpTable.Columns(tmpCol).DataType.Name = "String" Then
					tmpRows = tmpTable.Select(tmpCol & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpCol & " Asc")

					If tmpRows.Length > 0 Then
						MainGrid.Search(0, tmpRows(0)(tmpCol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, FoundRow, FoundCol)
						MainGrid.Sheets(0).ActiveRowIndex = FoundRow
					Else
						' No text value starts with the longer prefix, so the last character is
						' dropped and the active row stays where it was.
						lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
					End If
				Else
					MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, FoundRow, FoundCol)

					If Not FoundRow = -1 Then
						MainGrid.Sheets(0).ActiveRowIndex = FoundRow
					Else
						lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
					End If
				End If
		End Select
	End Sub

	''' <summary>
	''' Prepares text for a DataColumn LIKE expression. The wildcards * and % and the brackets are
	''' wrapped in brackets so they match themselves, and a single quote is doubled so the quoted
	''' literal does not end early. For example, O'N* becomes O''N[*].
	''' </summary>
	Private Function EscapeLikeValue(ByVal value As String) As String
		Dim sb As New StringBuilder
		For Each ch As Char In value
			Select Case ch
				Case "["c, "]"c, "*"c, "%"c
					sb.Append("[").Append(ch).Append("]")
				Case "'"c
					sb.Append("''")
				Case Else
					sb.Append(ch)
			End Select
		Next
		Return sb.ToString()
	End Function

	''' <summary>
	''' Clears the search text only when the user moves to a different column, so moving up and down
	''' within one column keeps the current prefix.
	''' </summary>
	Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As LeaveCellEventArgs) Handles MainGrid.LeaveCell
		If LastCol = e.NewColumn Then Exit Sub
		lblSearch.Text = ""
		LastCol = e.NewColumn
	End Sub
#End Region

	''' <summary>
	''' Toggles auto-filtering on every column, using the link text as the state. When the filter is
	''' turned off, the footer totals are summed again over the rows the row filter does not
	''' exclude.
	''' </summary>
	Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
		Dim TotalMTM As Double = 0
		Dim TotalIM As Double = 0
		With LinkLabel1
			If .Text = "Apply Filter" Then
				LinkLabel1.Text = "Remove Filter"
                ' Switching the filter on does not touch the totals; MainGrid_AutoFilteredColumn
                ' updates them when a filter is actually applied.
                MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
			Else
                LinkLabel1.Text = "Apply Filter"
                MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
				Dim i As Integer
				With MainGrid.Sheets(0)
					' Same summing and formatting as MainGrid_AutoFilteredColumn.
					For i = 0 To .RowCount - 1
						If Not .RowFilter.IsRowFilteredOut(i) Then
							TotalMTM += .Cells(i, cMainGrid.MTMmargin).Value		'MTM Margin
                            TotalIM += .Cells(i, cMainGrid.InitialMargin).Value      'Initial Margin
                        End If
					Next
				End With
				lblTotalMTM.Text = Format(TotalMTM, "###########0.00")
				lblTotalIM.Text = Format(TotalIM, "###########0.00")
			End If
		End With
	End Sub

	''' <summary>
	''' Shared handler for every export menu item. It works on a copy of tmpTable, so the grid is
	''' untouched. A Total row summing MTM Margin and Initial Margin over all rows is appended;
	''' unlike the footer labels, this total ignores any grid filter. The copy and a list of column
	''' names go to SetExportFlagTrue, which also receives the menu item that was clicked.
	''' </summary>
	Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click

		Dim tmpFrm As frmExport = New frmExport
		Dim tmpCol As DataColumn = New DataColumn
		Dim tmpRow As DataRow
		Dim tmpTable1 As DataTable = New DataTable
		Dim tmpT1 As DataTable = New DataTable		'For Total Row
		Dim drexp As DataRow
		Dim Totalclosing As Decimal = 0.0
		Dim Totaltraded As Decimal = 0.0

		With MainGrid.Sheets(0)
			' Copy() takes both the schema and the rows, so the total row and the column removals
			' below never reach the grid's table.
			tmpT1 = tmpTable.Copy()

			' Every row added by FillGridData has MTMMargin and InitialMargin set, so the Decimal
			' sums meet no nulls. With an empty table, the Total row holds 0 for both amounts.
			For Each drexp In tmpT1.Rows
				Totalclosing += drexp("MTMMargin")	'MTM Margin
				Totaltraded += drexp("InitialMargin")	'IM Margin
			Next
			drexp = tmpT1.NewRow

			drexp("ClientCode") = "Total"
			drexp("ClientType") = ""
			drexp("GroupId") = ""
			drexp("MTMMargin") = Totalclosing	'MTM Margin
			drexp("InitialMargin") = Totaltraded	'IM Margin

			tmpT1.Rows.Add(drexp)
		End With


		' Drops the seven columns that are hidden in the grid, leaving Client Code, Client Type,
		' Group ID, MTM Margin and Initial Margin, in that order.
		tmpT1.Columns.Remove("MTMCollection")
		tmpT1.Columns.Remove("MTMShortages")
		tmpT1.Columns.Remove("InitMarginColl")
		tmpT1.Columns.Remove("InitMarginShort")
		tmpT1.Columns.Remove("PremiumMargin")
		tmpT1.Columns.Remove("PremiumColl")
        tmpT1.Columns.Remove("PremiumShortages")

		' Column picker table: a blank-named first column, then one row per exported column name,
		' listed in the same order as the columns left in tmpT1.
		tmpCol = New DataColumn
		tmpCol.ColumnName = " "
		tmpTable1.Columns.Add(tmpCol)

		tmpCol = New DataColumn
		tmpCol.ColumnName = "ColName"
		tmpCol.DataType = System.Type.GetType("System.String")
		tmpCol.MaxLength = 50
		tmpTable1.Columns.Add(tmpCol)

		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Client Code"
		tmpTable1.Rows.Add(tmpRow)

		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Client Type"
		tmpTable1.Rows.Add(tmpRow)


		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Group ID"
		tmpTable1.Rows.Add(tmpRow)

		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "MTM Margin"	'MTM Margin
		tmpTable1.Rows.Add(tmpRow)


		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Initial Margin"	'IM
		tmpTable1.Rows.Add(tmpRow)

		' The export form is shown through its default instance, which is the one the prepared
		' data is handed to.
		SetExportFlagTrue(sender, FormName, tmpTable1, tmpT1)
		frmExport.ShowDialog()

	End Sub

	''' <summary>
	''' Builds the same five-column copy with its Total row as MnuMark_Click. It then fills the
	''' export form directly and sets only the XML flag.
	''' </summary>
	Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

		Dim tmpFrm As frmExport = New frmExport
		Dim i As Integer
		Dim tmpCol As DataColumn = New DataColumn
		Dim tmpRow As DataRow
		Dim tmpTable1 As DataTable = New DataTable
		Dim tmpT1 As DataTable = New DataTable		'For Total Row
		Dim Totalclosing As Decimal = 0.0
		Dim Totaltraded As Decimal = 0.0
		Dim drexp As DataRow
		With MainGrid.Sheets(0)

            tmpT1 = tmpTable.Copy()

			For Each drexp In tmpT1.Rows
				Totalclosing += drexp("MTMMargin")	'MTM Margin
				Totaltraded += drexp("InitialMargin")	'IM Margin
			Next
			drexp = tmpT1.NewRow

			drexp("ClientCode") = "Total"
			drexp("ClientType") = ""
			drexp("GroupId") = ""
			drexp("MTMMargin") = Totalclosing	'MTM Margin
			drexp("InitialMargin") = Totaltraded	'IM Margin

			tmpT1.Rows.Add(drexp)
		End With


		tmpT1.Columns.Remove("MTMCollection")
		tmpT1.Columns.Remove("MTMShortages")
		tmpT1.Columns.Remove("InitMarginColl")
		tmpT1.Columns.Remove("InitMarginShort")
		tmpT1.Columns.Remove("PremiumMargin")
		tmpT1.Columns.Remove("PremiumColl")
		tmpT1.Columns.Remove("PremiumShortages")

		frmExport.lblExpDet.Text = ""
		frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

		tmpCol = New DataColumn
		tmpCol.ColumnName = " "
		tmpTable1.Columns.Add(tmpCol)

		tmpCol = New DataColumn
		tmpCol.ColumnName = "ColName"
		tmpCol.DataType = System.Type.GetType("System.String")
		tmpCol.MaxLength = 50
		tmpTable1.Columns.Add(tmpCol)

		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Client Code"
		tmpTable1.Rows.Add(tmpRow)

		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Client Type"
		tmpTable1.Rows.Add(tmpRow)


		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Group ID"
		tmpTable1.Rows.Add(tmpRow)

		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "MTM Margin"
		tmpTable1.Rows.Add(tmpRow)


		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Initial Margin"
		tmpTable1.Rows.Add(tmpRow)

		With frmExport
			.ExpGrid.Sheets(0).DataSource = tmpTable1

			' Sets the first cell of every picker row to True so that all five columns start out
			' selected.
			For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
				.ExpGrid.Sheets(0).Cells(i, 0).Value = True
			Next

			.PassEntryName = FormName

			.NewExpGrid.Sheets(0).DataSource = tmpT1

            .ExcelFlag = False
			.ExcelWithHDFlag = False

			' Exactly one format flag is left True, and it selects XML.
			.XMLFlag = True
            .tmpPassTbl = tmpT1
		End With

		frmExport.ShowDialog()

	End Sub

	''' <summary>
	''' Same preparation as the XML variant, but it sets only the Excel-with-headers flag.
	''' </summary>
	Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim tmpFrm As frmExport = New frmExport
		Dim i As Integer
		Dim tmpCol As DataColumn = New DataColumn
        Dim tmpRow As DataRow
		Dim tmpTable1 As DataTable = New DataTable
		Dim tmpT1 As DataTable = New DataTable		'For Total Row
        Dim Totalclosing As Decimal = 0.0
        Dim Totaltraded As Decimal = 0.0
        Dim drexp As DataRow
		With MainGrid.Sheets(0)

			tmpT1 = tmpTable.Copy()

			For Each drexp In tmpT1.Rows
				Totalclosing += drexp("MTMMargin")	'MTM Margin
                Totaltraded += drexp("InitialMargin")	'IM Margin
            Next
			drexp = tmpT1.NewRow

			drexp("ClientCode") = "Total"
			drexp("ClientType") = ""
			drexp("GroupId") = ""
			drexp("MTMMargin") = Totalclosing	'MTM Margin
            drexp("InitialMargin") = Totaltraded	'IM Margin

			tmpT1.Rows.Add(drexp)
		End With


		tmpT1.Columns.Remove("MTMCollection")
		tmpT1.Columns.Remove("MTMShortages")
		tmpT1.Columns.Remove("InitMarginColl")
		tmpT1.Columns.Remove("InitMarginShort")
		tmpT1.Columns.Remove("PremiumMargin")
		tmpT1.Columns.Remove("PremiumColl")
		tmpT1.Columns.Remove("PremiumShortages")

		frmExport.lblExpDet.Text = ""
		frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

		tmpCol = New DataColumn
		tmpCol.ColumnName = " "
		tmpTable1.Columns.Add(tmpCol)

		tmpCol = New DataColumn
		tmpCol.ColumnName = "ColName"
		tmpCol.DataType = System.Type.GetType("System.String")
		tmpCol.MaxLength = 50
		tmpTable1.Columns.Add(tmpCol)

		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Client Code"
		tmpTable1.Rows.Add(tmpRow)

		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Client Type"
		tmpTable1.Rows.Add(tmpRow)


		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Group ID"
		tmpTable1.Rows.Add(tmpRow)

		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "MTM Margin"
		tmpTable1.Rows.Add(tmpRow)


		tmpRow = tmpTable1.NewRow()
		tmpRow("ColName") = "Initial Margin"
		tmpTable1.Rows.Add(tmpRow)

		With frmExport
			.ExpGrid.Sheets(0).DataSource = tmpTable1

			For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
				.ExpGrid.Sheets(0).Cells(i, 0).Value = True
			Next i

			.PassEntryName = FormName

			.NewExpGrid.Sheets(0).DataSource = tmpT1

            .ExcelFlag = False
			.XMLFlag = False
			' Excel-with-headers is the only format flag set to True.
			.ExcelWithHDFlag = True
            .tmpPassTbl = tmpT1
        End With

        frmExport.ShowDialog()

    End Sub

	''' <summary>
	''' Decodes a reply buffer into tmpTable and updates the footer totals. ReplyArr is ByRef, and
	''' negative MTM low parts are complemented inside it, so the caller's buffer is changed by this
	''' call.
	''' </summary>
	Private Sub FillGridData(ByRef ReplyArr() As Byte)
		Dim i As Integer, dl As Integer, offset As Integer
		Dim tmpCol As DataColumn = New DataColumn
		Dim tmpRow As DataRow
		Dim IMHigh As Double, IMLow As Double, IMCollHigh As Double, IMCollLow As Double, MTMHigh As Double, MTMLow As Double, PremHigh As Double, PremLow As Double, PremCollHigh As Double, PremCollLow As Double
		Dim TotalMTM As Double = 0
		Dim TotalIM As Double = 0
		Dim TotalMTMAll As Double = 0
		Dim TotalInitColl As Double = 0
		Dim TotalPrem As Double = 0

		' Clears the old rows so that a refresh replaces the report instead of adding to it.
		tmpTable.Rows.Clear()

		' dl, from GetDLRows, is the number of detail records the loop walks.
		dl = GetDLRows(ReplyArr, FldReply.Count)

		' The first record starts right after the 96-byte header.
		offset = FldReply.TotSize
        Dim RepCount As Integer
        Dim MsgType As Integer = GetNumber(ReplyArr, FldReply.MsgType, 4)
        Dim MsgTag As Integer = GetNumber(ReplyArr, FldReply.MsgTag, 4)
        Dim RepCode As Integer = GetNumber(ReplyArr, FldReply.RepCode, 4)
        Dim RepText As String, TraderCode As String, MemberCode As String, EntityType As String
        Dim GroupNo As Integer
        Dim myView As DataView

        ' The header's text fields are decoded as UTF-8 and trimmed with GetTrimmedStr.
        RepText = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.RepText, 40))
        MemberCode = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.MemberCode, 7))
        TraderCode = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.TraderCode, 7))
        RepCount = GetNumber(ReplyArr, FldReply.Count, 2)

		For i = 1 To dl
            ' A record for which AreAll255 holds over its first three GroupId bytes is skipped.
            ' The offset still advances below, so later records stay aligned.
            If Not AreAll255(ReplyArr, offset + FldReplyDet.GroupId, 3) Then
                GroupNo = GetNumber(ReplyArr, offset + FldReplyDet.GroupId, 4)
                ' An admin sees every group; any other user sees only records whose group number
                ' equals Init.GroupId. This condition is the same as gAdminFlag Or GroupNo =
                ' Init.GroupId.
                If gAdminFlag Or (Not gAdminFlag And GroupNo = Init.GroupId) Then
                    IMHigh = 0
                    IMLow = 0
                    IMCollHigh = 0
                    IMCollLow = 0
                    MTMHigh = 0
                    MTMLow = 0
                    PremHigh = 0
                    PremLow = 0
                    PremCollHigh = 0
                    PremCollLow = 0
                    EntityType = ""

                    tmpRow = tmpTable.NewRow
                    tmpRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + FldReplyDet.EntityCode, 12))	'client code
                    EntityType = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + FldReplyDet.EntityType, 1))

                    Select Case EntityType
                        Case "N" : tmpRow("ClientType") = "Normal"
                        Case "O" : tmpRow("ClientType") = "OWN"
                        Case "I" : tmpRow("ClientType") = "Institutional"
                    End Select

                    ' The group number is padded to three digits: 7 becomes Group007, and 1234
                    ' becomes Group1234.
                    tmpRow("GroupId") = "Group" & Format(GetNumber(ReplyArr, offset + FldReplyDet.GroupId, 4), "000")	'group name

                    ' GetNumberBoth reads the high part. Dividing by 10 means the raw integers
                    ' carry one implied decimal place.
                    MTMHigh = GetNumberBoth(ReplyArr, offset + FldReplyDet.MTMMarginHigh, 4) / 10
                    ' A low part whose first byte is 255 is taken as negative. Its four bytes are
                    ' complemented in place and the value is read as -(n+1)/10. For example, if
                    ' the complemented bytes read as 9, MTMLow = -(9+1)/10 = -1.
                    If ReplyArr(offset + FldReplyDet.MTMMarginLow) = 255 Then
                        ReplyArr(offset + FldReplyDet.MTMMarginLow + 0) = CByte(255 - ReplyArr(offset + FldReplyDet.MTMMarginLow + 0))
                        ReplyArr(offset + FldReplyDet.MTMMarginLow + 1) = CByte(255 - ReplyArr(offset + FldReplyDet.MTMMarginLow + 1))
                        ReplyArr(offset + FldReplyDet.MTMMarginLow + 2) = CByte(255 - ReplyArr(offset + FldReplyDet.MTMMarginLow + 2))
                        ReplyArr(offset + FldReplyDet.MTMMarginLow + 3) = CByte(255 - ReplyArr(offset + FldReplyDet.MTMMarginLow + 3))
                        MTMLow = (-1 * (GetNumber(ReplyArr, offset + FldReplyDet.MTMMarginLow, 4) + 1)) / 10
                    Else
                        MTMLow = GetNumber(ReplyArr, offset + FldReplyDet.MTMMarginLow, 4) / 10
                    End If

                    ' The high part counts units of 10,000,000. For example, high 2 and low 500
                    ' give 20,000,500. For a negative high part the low part is subtracted
                    ' instead: high -1 and low 250 give -10,000,250.
                    If MTMHigh = 0 Then
                        tmpRow("MTMMargin") = Val(MTMHigh) * 10000000 + Val(MTMLow)
                    ElseIf MTMHigh > 0 Then
                        tmpRow("MTMMargin") = Val(MTMHigh) * 10000000 + Val(MTMLow)
                    Else
                        tmpRow("MTMMargin") = Val(MTMHigh) * 10000000 - Val(MTMLow)
                    End If
                    TotalMTM += Val(tmpRow("MTMMargin"))

                    ' The Initial Margin figures are read from the IntMarginColl fields of the
                    ' record.
                    IMHigh = GetNumber(ReplyArr, offset + FldReplyDet.IntMarginCollHigh, 4) / 10
                    IMLow = GetNumber(ReplyArr, offset + FldReplyDet.IntMarginCollLow, 4) / 10

                    tmpRow("MTMCollection") = 0
                    ' A shortage exists only when MTM is not positive. For example, -250 gives
                    ' 250, and any positive value gives 0.
                    tmpRow("MTMShortages") = IIf(tmpRow("MTMMargin") > 0, 0, Math.Abs(tmpRow("MTMMargin")))
                    ' Initial Margin holds the negated amount and InitMarginColl the positive one.
                    ' For example, a raw low of 12345 with high 0 gives -1234.5 and 1234.5.
                    tmpRow("InitialMargin") = (Val(IMHigh) * 10000000 + Val(IMLow)) * -1
                    tmpRow("InitMarginColl") = Val(IMHigh) * 10000000 + Val(IMLow)
                    tmpRow("InitMarginShort") = 0
                    tmpRow("PremiumMargin") = Val(PremHigh) * 10000000 + Val(PremLow)
                    tmpRow("PremiumColl") = 0
                    tmpRow("PremiumShortages") = 0

                    TotalIM += Val(tmpRow("InitialMargin"))
                    TotalMTMAll += Val(tmpRow("MTMMargin"))
                    TotalInitColl += 0
                    TotalPrem += Val(tmpRow("PremiumMargin"))

                    tmpTable.Rows.Add(tmpRow)
                End If
            End If

            ' Moves on to the next 68-byte record within the current packet.
            offset += FldReplyDet.TotSize
            ' After every sixth record, the offset jumps to the next packet: packet number ×
            ' RepPacketSize plus the 96-byte header. After record 6, for example, it becomes
            ' RepPacketSize + 96. The division is exact because i is a multiple of 6 here.
            If i Mod FldReply.PacketRepCount = 0 Then offset = CInt(i / FldReply.PacketRepCount * RepPacketSize + FldReply.TotSize)
        Next

        ' The footer totals cover all decoded rows, since the grid has not been rebound and
        ' filtered yet.
        lblTotalMTM.Text = Format(TotalMTM, "###########0.00")
        lblTotalIM.Text = Format(TotalIM, "###########0.00")

        ' ToTable returns a new table sorted by client code with the same columns. tmpTable is
        ' reassigned to it so that the search and the export code work on the rows the grid shows.
        myView = tmpTable.DefaultView
        myView.Sort = "ClientCode"
        tmpTable = myView.ToTable()

        ' Rebinding the grid here means callers must run ConfMainGrid again, which
        ' btnRefresh_Click does.
        MainGrid.Sheets(0).DataSource = tmpTable
    End Sub

	''' <summary>
	''' Fetches the notice. When the notice type is 1605 and the 4-byte value at byte 24 equals the
	''' expected reply id, it ends the wait loop in btnRefresh_Click.
	''' </summary>
	Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim tmpArr() As Byte

		tmpArr = UMSRouteObj.Fetch()

		If UMSType = 1605 And GetNumber(tmpArr, 24, 4) = PacketReplyId Then ExitFlag = True
	End Sub

	''' <summary>
	''' Writes each of bytes 0 through 875 to TextBox1 as its index and its one-byte UTF-8 text. tmp
	''' must hold at least 876 bytes.
	''' </summary>
	Public Function ABC2(ByVal tmp() As Byte)
		TextBox1.Text = ""

		Dim i As Integer
		Dim ExchSeg As String
		For i = 0 To 875
			ExchSeg = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(tmp, i, 1))

			TextBox1.Text += i.ToString & "  String " & ExchSeg & vbCrLf
		Next
	End Function

	''' <summary>
	''' Sends the margin query and waits for the reply without blocking the UI. The button is
	''' disabled for the whole round trip, so a second query cannot start while one is still
	''' pending. It is enabled again on every path.
	''' </summary>
	Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
		Dim tmpArr() As Byte
		Dim NewArr() As Byte
		Dim RealReplyArr() As Byte
		Dim RepStatus As eFBStatus
		Dim ReceiveFlag As Boolean

		btnRefresh.Enabled = False

		tmpArr = GetSendArr(PacketRequestId)

		' A Button in Tag serves as a "no data yet" marker. The loop treats Tag as new data only
		' once it holds an array.
		Me.Tag = New Button
		' Empties the shared receive buffer, so that a Length of 0 after the wait means no reply
		' bytes arrived.
		ReDim SocketRcvArr(-1)
		' The query only counts as sent when DispatchMsg reports the full request length. Anything
		' less is reported as a transmission error.
		If (MITAREN_MsgBridge.DispatchMsg(tmpArr, PacketRequestId, PacketReplyId, Me, False, True) = tmpArr.Length) Then
			UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Margin Collection Reporting Query Sent, Waiting for Reply !")

			ExitFlag = False
			ReceiveFlag = False
			' Busy-waits until ExitFlag is set by the reply notice, Cancel or form closing. Each
			' byte array found in Tag is collected and Tag is reset to the marker.
			While Not ExitFlag
				If Me.Tag.GetType.IsArray Then
					NewArr = CType(Me.Tag, Byte())
					Me.Tag = New Button
					If Not ReceiveFlag Then
						' The first chunk sizes the buffer to exactly its own length.
						ReDim Preserve RealReplyArr(NewArr.GetLength(0) - 1)
						Array.Copy(NewArr, 0, RealReplyArr, 0, NewArr.GetLength(0))
					Else
						' Each later chunk grows the buffer by its length and is copied to the
						' end. For example, 500 bytes plus 300 gives 800 bytes, with the new chunk
						' copied in at index 500.
						ReDim Preserve RealReplyArr((RealReplyArr.GetLength(0)) + (NewArr.GetLength(0) - 1))
						Array.Copy(NewArr, 0, RealReplyArr, RealReplyArr.GetLength(0) - NewArr.GetLength(0), NewArr.GetLength(0))

					End If
					ReceiveFlag = True
				End If
				' Lets the form keep handling events, including the notice and Cancel, while the
				' loop runs on the UI thread.
				Application.DoEvents()
			End While


			' The reply that gets decoded is the one in SocketRcvArr.
			RealReplyArr = SocketRcvArr
			ReceiveFlag = IIf(RealReplyArr.Length = 0, False, True)
            ' Removes the pending reply node for this reply id once the wait is over.
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)

			If ReceiveFlag Then

				' UpdateFBStatus reads the reply and shows its status. Only a success status leads
				' to rebuilding the grid.
				RepStatus = UpdateFBStatus(lblReplyImage, lblReplyText, RealReplyArr)

				If RepStatus = eFBStatus.eFBStatus_Success Then
                    FillGridData(RealReplyArr)

					ConfMainGrid()

				End If
			Else
				' An empty reply is shown as processed successfully, and the grid keeps its
				' previous rows.
				UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Margin Collection Reporting Query Processed!")
			End If

		Else
			' Error status shown when DispatchMsg reports a different length than the request.
			UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
		End If

		btnRefresh.Enabled = True

	End Sub


    ''' <summary>
    ''' Prints the current selection range with a header naming the member and trader codes, the
    ''' current date in dd-MM-yyyy form and the time of day.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnPrint.Click

        ' //For the header to be printed in the Print Screen
        With pi
            ' Anchor and lead cells of the selection become the print range, so only the selected
            ' block is printed.
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow

            ' The slash sequences are Spread print-header codes that set the font (Arial), size 9
            ' and bold style around the header text.
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lMargin Collection Reporting Details For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With

        ' Recreates the default print options form if it was disposed after a previous use.
        If printopts.IsDisposed Then My.Forms.printopts = New printopts

        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Runs the first query as soon as the form is visible, so the report fills without a click.
    ''' </summary>
    Private Sub frmMarginCollRep_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        btnRefresh_Click(sender, e)
    End Sub

	''' <summary>
	''' SetGrouping changes the grid's grouping state, and ConfMainGrid is applied again afterwards
	''' to restore the column layout.
	''' </summary>
	Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked

		SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
		ConfMainGrid()
	End Sub

	''' <summary>
	''' Applies the grouping policy chosen in the combo box to the grid.
	''' </summary>
	Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged

		ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
	End Sub

	''' <summary>
	''' Applies the clsCustColor theme to the panels, labels, links, buttons and grid skin. It
	''' returns True in every case.
	''' </summary>
	Function SetColor() As Boolean
		Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
		lblSearch.ForeColor = clsCustColor.Label_ForeColor
		lblSearch.BackColor = clsCustColor.Label_BackColor

		lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
		lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor

        llGrouping.ForeColor = clsCustColor.Link_ForeColor
		llGrouping.BackColor = clsCustColor.Link_BackColor
		llGrouping.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
		llGrouping.ActiveLinkColor = clsCustColor.Link_ActiveColor
		llGrouping.LinkColor = clsCustColor.Link_LinkColor
		llGrouping.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

		LinkLabel1.ForeColor = clsCustColor.Link_ForeColor
		LinkLabel1.BackColor = clsCustColor.Link_BackColor
        LinkLabel1.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        LinkLabel1.ActiveLinkColor = clsCustColor.Link_ActiveColor
		LinkLabel1.LinkColor = clsCustColor.Link_LinkColor
        LinkLabel1.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

		Label5.ForeColor = clsCustColor.Label_ForeColor
		Label5.BackColor = clsCustColor.Label_BackColor
		FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
		FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        Panel4.BackColor = clsCustColor.ActionBar_BackColor
        Label1.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label1.BackColor = clsCustColor.Label_MTM_BackColor

        Label3.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label3.BackColor = clsCustColor.Label_MTM_BackColor

        lblTotalIM.ForeColor = clsCustColor.Label_MTM_ForeColor
        lblTotalIM.BackColor = clsCustColor.Label_MTM_BackColor

        lblTotalMTM.ForeColor = clsCustColor.Label_MTM_ForeColor
        lblTotalMTM.BackColor = clsCustColor.Label_MTM_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
		btnChange.ForeColor = clsCustColor.ActionButton_ForeColor
		btnChange.BackColor = clsCustColor.ActionButton_BackColor
		BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
		BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
		btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
		btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
		btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
		btnCancel.BackColor = clsCustColor.ActionButton_BackColor

		lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
		lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

		clsCustColor.SetGridSkin(MainGrid)

		Return True

	End Function
End Class
