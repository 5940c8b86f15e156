' Shows collateral status records from the server in a spreadsheet grid, and supports searching,
' filtering, grouping, printing and export over them. Refresh, which also runs when the form is
' first shown, sends a request packet. It then loops on DoEvents until ExitFlag is set by the
' matching UMS reply, by Cancel or by closing. The reply bytes are parsed record by record into
' tmpTable, which is bound to the grid. The grid, the incremental key search and the export menu
' all read that one table, so its column order must match the cMainGrid indices. Load builds the
' table and registers for UMS type 1605, and closing unregisters it.
Imports FarPoint.Win.Spread

Public Class frmCollStatus

   ''' <summary>
   ''' Byte offsets into the reply header. TotSize (72) is the header length, so the first detail
   ''' record starts there. PacketRepCount (5) is the number of records per packet, which
   ''' FillGridData applies as the literal 5.
   ''' </summary>
   Enum FldReply
      MsgType = 0
      MsgTag = 4
      RepCode = 8
      RepText = 12
      MemberCode = 52
      TraderCode = 59
      CallCount = 68
      TotSize = 72
      PacketRepCount = 5
   End Enum

   ''' <summary>
   ''' Byte offsets inside one 76-byte detail record, counted from the start of that record.
   ''' FillGridData adds the running record offset to each of them.
   ''' </summary>
   Enum FldReplyDet
      CallValHigh = 0
      CallValLow = 4
      Quantity = 8
      DepType = 12
      CapType = 13
      AccType = 14
      DeptCode = 15
      BankCode = 21
      ScripCode = 27
      RefNo = 35
      ExpDate = 52
      ClaimDate = 63
      TotSize = 76
   End Enum

   ''' <summary>
   ''' Zero-based grid column indices. They must follow the order in which Load adds columns to
   ''' tmpTable, because ConfMainGrid formats columns by these indices and KeyPress maps the active
   ''' grid column to a table column by the same index. TotCols equals the column count, 9.
   ''' </summary>
   Enum cMainGrid
      RefAcNo
      Description
      DepositoryCode
      ClaimDate
      ExpirayDate
      BankCode
      Amount
      ScriptCode
      Qunatity
      TotCols
   End Enum

   ''' <summary>
   ''' Data behind MainGrid. It is cleared and refilled on each successful refresh and handed
   ''' unchanged to the export dialog.
   ''' </summary>
   Dim tmpTable As New DataTable
   ''' <summary>
   ''' Grid column in which the current incremental search text was typed. Moving to another column
   ''' clears the search text.
   ''' </summary>
   Private LastCol As Integer
   Private tmpMastCode As String
   Private FormName As String = "Collateral Status "
   Private tmpChange As Boolean
   ''' <summary>
   ''' Ends the wait loop in btnRefresh_Click. It is set by the matching UMS reply, by Cancel and by
   ''' FormClosing.
   ''' </summary>
   Private ExitFlag As Boolean

   ''' <summary>
   ''' The request id is sent out. The reply id is matched against the 4-byte field at offset 24 of
   ''' incoming type-1605 messages, and is also passed to DispatchMsg and RemoveMsgNode.
   ''' </summary>
   Private PacketRequestId As Integer = 1462
   Private PacketReplyId As Integer = 1562

   ''' <summary>
   ''' Added to the message bridge registry in Load and removed in FormClosing, so UMSArrived is
   ''' raised only while the form is open.
   ''' </summary>
   Public WithEvents UMSRouteObj As New UMSRoute

   Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

      ' Setting the flag before closing lets a refresh still spinning in its DoEvents loop fall
      ' out of the loop.
      ExitFlag = True
      Me.Close()
      Exit Sub
   End Sub

   ''' <summary>
   ''' Handles all six export menu items in one place. It builds a list of the nine column captions,
   ''' one row each, with an unnamed first column, then passes the clicked item as sender together
   ''' with FormName, the list and tmpTable to SetExportFlagTrue before showing the shared export
   ''' dialog.
   ''' </summary>
   Private Sub MnuMark_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
      Dim frmNew As New frmExport
      Dim tblColumn As DataColumn = New DataColumn
      Dim tblRow As DataRow
      Dim Expdt As New DataTable

      ' The first column is unnamed and untyped. The captions added below follow the same order as
      ' the tmpTable columns, so row i describes data column i.
      tblColumn = New DataColumn()
      tblColumn.ColumnName = " "
      Expdt.Columns.Add(tblColumn)

      tblColumn = New DataColumn()
      tblColumn.ColumnName = "ColName"
      tblColumn.DataType = System.Type.GetType("System.String")
      tblColumn.MaxLength = 50
      Expdt.Columns.Add(tblColumn)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Reference A/c No."
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Description"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Depository Code"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Claim Date"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Expiray Date"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Bank Code"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Amount"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Contract Code"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Qunatity"
      Expdt.Rows.Add(tblRow)

      ' The sender is forwarded so the shared helper knows which menu item was chosen. The dialog
      ' is then shown through the default frmExport instance, not through frmNew.
      Call SetExportFlagTrue(sender, FormName, Expdt, tmpTable)
      frmExport.ShowDialog()
   End Sub

   Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      Dim i As Integer
      Dim frmNew As New frmExport
      Dim tblColumn As DataColumn = New DataColumn
      Dim tblRow As DataRow
      Dim Expdt As New DataTable

      frmExport.lblExpDet.Text = ""
      frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

      tblColumn = New DataColumn()
      tblColumn.ColumnName = " "
      Expdt.Columns.Add(tblColumn)

      tblColumn = New DataColumn()
      tblColumn.ColumnName = "ColName"
      tblColumn.DataType = System.Type.GetType("System.String")
      tblColumn.MaxLength = 50
      Expdt.Columns.Add(tblColumn)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Reference A/c No."
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Description"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Depository Code"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Claim Date"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Expiray Date"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Bank Code"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Amount"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Contract Code"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Qunatity"
      Expdt.Rows.Add(tblRow)

      With frmExport
         .ExpGrid.Sheets(0).DataSource = Expdt
         For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
            .ExpGrid.Sheets(0).Cells(i, 0).Value = True
         Next
         .PassEntryName = FormName
         .NewExpGrid.Sheets(0).DataSource = tmpTable
         .ExcelFlag = False
         .ExcelWithHDFlag = False
         .XMLFlag = True
         .tmpPassTbl = tmpTable
      End With
      frmExport.ShowDialog()
   End Sub

   Private Sub frmCollStatus_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      ' The flag is set first so that a refresh still waiting for a reply stops looping. The route
      ' object is then removed so no further messages reach this closing form.
      ExitFlag = True
      MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
      getFormPosition(Me)
   End Sub

   Private Sub frmCollStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ' The saved position is restored before anything else. FormClosing stores it back through
      ' getFormPosition.
      Call setFormPosition(Me)

      Dim tblColumn As DataColumn = New DataColumn
      Call SetColor()

      ' Registers interest in UMS type 1605 before the object joins the bridge registry, so
      ' replies of that type can raise UMSArrived.
      UMSRouteObj.RegisterUMSType(1605)
      MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

      ' The order of the columns added below sets the column indices used by cMainGrid and by
      ' MainGrid_KeyPress. Any new or moved column must be reflected in both.
      tblColumn = New DataColumn()
      tblColumn.ColumnName = "RefAcNo"
      tblColumn.DataType = System.Type.GetType("System.String")
      tblColumn.MaxLength = 20
      tmpTable.Columns.Add(tblColumn)

      tblColumn = New DataColumn()
      tblColumn.ColumnName = "Description"
      tblColumn.DataType = System.Type.GetType("System.String")
      tblColumn.MaxLength = 20
      tmpTable.Columns.Add(tblColumn)

      tblColumn = New DataColumn()
      tblColumn.ColumnName = "DepositoryCode"
      tblColumn.DataType = System.Type.GetType("System.String")
      tblColumn.MaxLength = 10
      tmpTable.Columns.Add(tblColumn)

      tblColumn = New DataColumn()
      tblColumn.ColumnName = "ClaimDate"
      tblColumn.DataType = System.Type.GetType("System.String")
      tblColumn.MaxLength = 10
      tmpTable.Columns.Add(tblColumn)

      tblColumn = New DataColumn()
      tblColumn.ColumnName = "ExpiryDate"
      tblColumn.DataType = System.Type.GetType("System.String")
      tblColumn.MaxLength = 10
      tmpTable.Columns.Add(tblColumn)

      tblColumn = New DataColumn()
      tblColumn.ColumnName = "BankCode"
      tblColumn.DataType = System.Type.GetType("System.String")
      tblColumn.MaxLength = 10
      tmpTable.Columns.Add(tblColumn)

      tblColumn = New DataColumn()
      tblColumn.ColumnName = "Amount"
      tblColumn.DataType = System.Type.GetType("System.Decimal")
      ' Amount is Decimal and Quantity is Int32. Because these are not strings, the key search
      ' uses a direct grid search on them instead of a LIKE query.
      tmpTable.Columns.Add(tblColumn)

      tblColumn = New DataColumn()
      tblColumn.ColumnName = "ScriptCode"
      tblColumn.DataType = System.Type.GetType("System.String")
      tblColumn.MaxLength = 20
      tmpTable.Columns.Add(tblColumn)


      tblColumn = New DataColumn()
      tblColumn.ColumnName = "Quantity"
      tblColumn.DataType = System.Type.GetType("System.Int32")
      tmpTable.Columns.Add(tblColumn)

      ' Binding creates the grid columns. Auto sort is enabled on every column (-1), and the rows
      ' are first sorted on the first column.
      MainGrid.Sheets(0).DataSource = tmpTable
      MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
      MainGrid.Sheets(0).AutoSortColumn(0)

      ' ConfMainGrid runs after binding because it formats the columns that binding created.
      Call ConfMainGrid()
      LastCol = 0
   End Sub

#Region "Grid Cofiguration"

   ''' <summary>
   ''' Sets header text, alignment, width and cell types for every grid column. It runs again after
   ''' each refill and each grouping change so that these settings are reapplied.
   ''' </summary>
   Function ConfMainGrid()
      Dim StrTDt As New FarPoint.Win.Spread.CellType.DateTimeCellType
      Dim ClaimDT As New FarPoint.Win.Spread.CellType.DateTimeCellType
      Dim StrAmt As New FarPoint.Win.Spread.CellType.NumberCellType
      Dim StrQty As New FarPoint.Win.Spread.CellType.NumberCellType
      Dim keyTab As New FarPoint.Win.Spread.InputMap

      keyTab = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
      ' Tab and Escape are mapped to no action while the grid has focus.
      keyTab.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
      keyTab = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
      keyTab.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

      ClaimDT.DateTimeFormat = CellType.DateTimeFormat.ShortDate
      StrTDt.DateTimeFormat = CellType.DateTimeFormat.ShortDate

      ' Amount shows two decimals with comma grouping and is capped at 999999999999.99.
      StrAmt.DecimalPlaces = 2
      StrAmt.Separator = ","
      StrAmt.ShowSeparator = True
      StrAmt.MaximumValue = 999999999999.99

      ' Quantity is shown as a whole number up to 999999.
      StrQty.DecimalPlaces = 0
      StrQty.MaximumValue = 999999

      With MainGrid.Sheets(0)
         .ColumnHeader.RowCount = 1

         .ColumnHeader.Cells(0, cMainGrid.RefAcNo).Text = "Reference A/c No."
         .ColumnHeader.Cells(0, cMainGrid.RefAcNo).HorizontalAlignment = CellHorizontalAlignment.Left
         .ColumnHeader.Cells(0, cMainGrid.RefAcNo).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.RefAcNo).Width = 150
         .Columns(cMainGrid.RefAcNo).VerticalAlignment = CellVerticalAlignment.Center

         .ColumnHeader.Cells(0, cMainGrid.Description).Text = "Description"
         .ColumnHeader.Cells(0, cMainGrid.Description).HorizontalAlignment = CellHorizontalAlignment.Left
         .ColumnHeader.Cells(0, cMainGrid.Description).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.Description).Width = 100
         .Columns(cMainGrid.Description).VerticalAlignment = CellVerticalAlignment.Center

         .ColumnHeader.Cells(0, cMainGrid.DepositoryCode).Text = "Depository Code"
         .ColumnHeader.Cells(0, cMainGrid.DepositoryCode).HorizontalAlignment = CellHorizontalAlignment.Left
         .ColumnHeader.Cells(0, cMainGrid.DepositoryCode).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.DepositoryCode).Width = 120
         .Columns(cMainGrid.DepositoryCode).VerticalAlignment = CellVerticalAlignment.Center

         .ColumnHeader.Cells(0, cMainGrid.ClaimDate).Text = "Claim Date"
         .ColumnHeader.Cells(0, cMainGrid.ClaimDate).HorizontalAlignment = CellHorizontalAlignment.Left
         .ColumnHeader.Cells(0, cMainGrid.ClaimDate).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.ClaimDate).Width = 90
         .Columns(cMainGrid.ClaimDate).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.ClaimDate).CellType = ClaimDT

         .ColumnHeader.Cells(0, cMainGrid.ExpirayDate).Text = "Expiry Date"
         .ColumnHeader.Cells(0, cMainGrid.ExpirayDate).HorizontalAlignment = CellHorizontalAlignment.Left
         .ColumnHeader.Cells(0, cMainGrid.ExpirayDate).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.ExpirayDate).Width = 90
         .Columns(cMainGrid.ExpirayDate).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.ExpirayDate).CellType = StrTDt

         .ColumnHeader.Cells(0, cMainGrid.BankCode).Text = "Bank Code"
         .ColumnHeader.Cells(0, cMainGrid.BankCode).HorizontalAlignment = CellHorizontalAlignment.Left
         .ColumnHeader.Cells(0, cMainGrid.BankCode).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.BankCode).Width = 85
         .Columns(cMainGrid.BankCode).VerticalAlignment = CellVerticalAlignment.Center

         .ColumnHeader.Cells(0, cMainGrid.Amount).Text = "Amount"
         .ColumnHeader.Cells(0, cMainGrid.Amount).HorizontalAlignment = CellHorizontalAlignment.Right
         .ColumnHeader.Cells(0, cMainGrid.Amount).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.Amount).Width = 110
         .Columns(cMainGrid.Amount).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.Amount).CellType = StrAmt

         .ColumnHeader.Cells(0, cMainGrid.ScriptCode).Text = "Contract Code"
         .ColumnHeader.Cells(0, cMainGrid.ScriptCode).HorizontalAlignment = CellHorizontalAlignment.Left
         .ColumnHeader.Cells(0, cMainGrid.ScriptCode).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.ScriptCode).Width = 200
         .Columns(cMainGrid.ScriptCode).VerticalAlignment = CellVerticalAlignment.Center

         .ColumnHeader.Cells(0, cMainGrid.Qunatity).Text = "Quantity"
         .ColumnHeader.Cells(0, cMainGrid.Qunatity).HorizontalAlignment = CellHorizontalAlignment.Right
         .ColumnHeader.Cells(0, cMainGrid.Qunatity).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.Qunatity).Width = 80
         .Columns(cMainGrid.Qunatity).VerticalAlignment = CellVerticalAlignment.Center
         .Columns(cMainGrid.Qunatity).CellType = StrQty

      End With
      SetGridRow(MainGrid, 0)
   End Function

   ''' <summary>
   ''' Ctrl+F opens the grid's own search dialog on the active sheet.
   ''' </summary>
   Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown

      If (e.Control = True) And (e.KeyCode = Keys.F) Then
         MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
      End If

   End Sub

   ''' <summary>
   ''' Incremental search: typed characters build up in lblSearch, and the active row moves to the
   ''' first match in the current column. A character that finds nothing is dropped again, so
   ''' lblSearch always holds the longest prefix that still matches.
   ''' </summary>
   Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
      Dim tmptext As String
      ' The grid's active column index is used as an index into tmpTable.Columns. This is only
      ' correct while both share the cMainGrid order.
      tmptext = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
      Dim r, n As Integer

      Dim tmpDR() As DataRow

      Select Case e.KeyChar
         ' Backspace removes the last character and searches again with the shorter text. With an
         ' empty lblSearch nothing happens.
         Case ChrW(Keys.Back)
            If lblSearch.Text.Length > 0 Then
               lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
               If tmpTable.Columns(tmptext).DataType.Name = "String" Then
                  ' For string columns the table is queried with a prefix LIKE and sorted
                  ' ascending. The first hit's full text is then searched in the grid's active
                  ' column from row 0 to find its row index r.
                  tmpDR = tmpTable.Select(tmptext & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmptext & " Asc")
                  If tmpDR.Length > 0 Then
                     MainGrid.Search(0, CStr(tmpDR(0).Item(tmptext)), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, r, n)
                     MainGrid.Sheets(0).ActiveRowIndex = r
                  End If
               Else
                  ' Numeric columns are searched in the grid directly with the typed text. Search
                  ' reports r = -1 when nothing is found, and then the active row stays put.
                  MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, r, n)
                  If r <> -1 Then
                     MainGrid.Sheets(0).ActiveRowIndex = r
                  End If
               End If

            End If
            Exit Sub
         Case Else
            ' For example, typing "A" then "B" in RefAcNo queries RefAcNo LIKE 'AB*'. If no
            ' account starts with AB, the "B" is removed and the text returns to "A".
            lblSearch.Text = lblSearch.Text & e.KeyChar
            If tmpTable.Columns(tmptext).DataType.Name = "String" Then
               tmpDR = tmpTable.Select(tmptext & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmptext & " Asc")
               If tmpDR.Length > 0 Then
                  MainGrid.Search(0, CStr(tmpDR(0).Item(tmptext)), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, r, n)
                  MainGrid.Sheets(0).ActiveRowIndex = r
               Else
                  lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
               End If
            Else
               MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, r, n)
               If r <> -1 Then
                  MainGrid.Sheets(0).ActiveRowIndex = r
               Else
                  lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
               End If
            End If
      End Select

   End Sub

   ''' <summary>
   ''' The search prefix belongs to one column only, so it is reset as soon as the active cell moves
   ''' to a different column.
   ''' </summary>
   Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
      If Not LastCol = e.NewColumn Then
         lblSearch.Text = ""
         LastCol = e.NewColumn
      End If
   End Sub

   ''' <summary>
   ''' Escapes text for a DataTable LIKE literal. The wildcard and bracket characters are wrapped in
   ''' brackets and single quotes are doubled. For example, "50%" becomes "50[%]" and "O'N" becomes
   ''' "O''N", so the typed text is matched literally inside the quoted pattern.
   ''' </summary>
   Private Function EscapeLikeValue(ByVal value As String) As String
      Dim sb As New System.Text.StringBuilder
      For Each c As Char In value
         Select Case c
            Case "["c, "]"c, "*"c, "%"c
               sb.Append("[").Append(c).Append("]")
            Case "'"c
               sb.Append("''")
            Case Else
               sb.Append(c)
         End Select
      Next
      Return sb.ToString()
   End Function

#End Region

   Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
      ' The link's own caption holds the filter state. Auto filter is switched on or off for every
      ' column of the active sheet together.
      If LinkLabel1.Text = "Apply Filter" Then
         LinkLabel1.Text = "Remove Filter"
         MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
      Else
         LinkLabel1.Text = "Apply Filter"
         MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
      End If
   End Sub

   Private Sub MnuExpToxlswithHD_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      Dim frmNew As New frmExport
      Dim tblColumn As New DataColumn
      Dim tblRow As DataRow
      Dim Expdt As New DataTable
      Dim i As Integer

      frmExport.lblExpDet.Text = ""
      frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

      tblColumn = New DataColumn()
      tblColumn.ColumnName = " "
      Expdt.Columns.Add(tblColumn)

      tblColumn = New DataColumn()
      tblColumn.ColumnName = "ColName"
      tblColumn.DataType = System.Type.GetType("System.String")
      tblColumn.MaxLength = 50
      Expdt.Columns.Add(tblColumn)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Reference A/c No."
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Description"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Depository Code"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Claim Date"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Expiray Date"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Bank Code"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Amount"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Contract Code"
      Expdt.Rows.Add(tblRow)

      tblRow = Expdt.NewRow()
      tblRow("ColName") = "Qunatity"
      Expdt.Rows.Add(tblRow)
      With frmExport
         .ExpGrid.Sheets(0).DataSource = Expdt
         For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
            .ExpGrid.Sheets(0).Cells(i, 0).Value = True
         Next
         .PassEntryName = FormName
         .NewExpGrid.Sheets(0).DataSource = tmpTable
         .ExcelFlag = False
         .XMLFlag = False
         .ExcelWithHDFlag = True
         .tmpPassTbl = tmpTable

      End With
      frmExport.ShowDialog()
   End Sub

#Region "MSGRCV"

   ''' <summary>
   ''' Parses a full reply buffer into tmpTable, one row per detail record. The buffer is expected
   ''' to start with a 72-byte header, and records are read at FldReplyDet offsets from the running
   ''' offset n.
   ''' </summary>
   Private Sub FillGridData(ByRef ReplyArr() As Byte)

      Dim i As Integer
      Dim l, n, k As Integer
      Dim Drow As DataRow
      Dim tblColumn As DataColumn = New DataColumn

      Dim CallValHigh As Double
      Dim CallValLow As Double
      Dim Description As String

      ' Old rows are dropped, so each refresh replaces the grid contents instead of appending to
      ' them.
      tmpTable.Rows.Clear()

      ' The record count k is read through GetDLRows at header offset 68. Reading starts right
      ' after the header, at byte 72.
      k = GetDLRows(ReplyArr, FldReply.CallCount)
      n = FldReply.TotSize

      For i = 1 To k
         CallValHigh = 0
         CallValLow = 0
         Drow = tmpTable.NewRow

         '------ RefAcNo -----------
         Drow!RefAcNo = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, n + FldReplyDet.RefNo, 17))

         '------ Description -----------
         Description = CStr(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, n + FldReplyDet.DepType, 1)))

         ' Maps the one-letter deposit type to its display text. Any other letter leaves
         ' Description null, and such rows then get none of the type-specific fields below.
         If Description = "B" Then
            Drow!Description = "Bank Guarantees"
         ElseIf Description = "C" Then
            Drow!Description = "Cash"
         ElseIf Description = "F" Then
            Drow!Description = "Fixed Deposite"
         ElseIf Description = "O" Then
            Drow!Description = "Other"
         ElseIf Description = "S" Then
            Drow!Description = "Securities"
         End If

         '------ DepositoryCode -----------
         If Drow!Description.ToString = "Securities" Then

            ' Only Securities rows carry depository code, contract code and quantity. For all
            ' other types these columns stay null.
            Drow!DepositoryCode = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, n + FldReplyDet.DeptCode, 6))

            '------ ScriptCode -----------
            Drow!ScriptCode = CStr(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, n + FldReplyDet.BankCode, 8)))

            '------ Quantity -----------
            Drow!Quantity = GetNumber(ReplyArr, n + FldReplyDet.Quantity, 4)
         End If

         '------ Claim Date -----------
         Drow!ClaimDate = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, n + FldReplyDet.ClaimDate, 10))

         '------ Expiry Date -----------
         Drow!ExpiryDate = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, n + FldReplyDet.ExpDate, 10))

         '------ Bank Code -----------
         If Drow!Description = "Fixed Deposite" Then
            ' Only Fixed Deposite rows carry a bank code.
            Drow!BankCode = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, n + FldReplyDet.BankCode, 6))
         End If

         '------ Amount -----------
         CallValHigh = GetNumber(ReplyArr, n + FldReplyDet.CallValHigh, 4) / 10
         CallValLow = GetNumber(ReplyArr, n + FldReplyDet.CallValLow, 4) / 10
         ' Each 4-byte value is divided by 10. The high part is then scaled by 10^7 and the low
         ' part added. For example, if GetNumber returns 25 and 1234560, the results are 2.5 and
         ' 123456, so Amount = 2.5 * 10^7 + 123456 = 25123456.
         Drow!Amount = Val(CallValHigh) * 10 ^ 7 + Val(CallValLow)


         tmpTable.Rows.Add(Drow)
         ' Records inside one packet are contiguous, 76 bytes apart. The first five therefore
         ' start at 72, 148, 224, 300 and 376.
         n = n + FldReplyDet.TotSize
         If i Mod 5 = 0 Then
            ' After every fifth record the offset jumps to the next packet's first record, at (i /
            ' 5) * RepPacketSize + 72. For example, after record 5 this is RepPacketSize + 72,
            ' which skips the rest of the current packet and the next header.
            n = CInt((i / 5) * RepPacketSize + FldReply.TotSize)
         End If
      Next i
   End Sub

   ''' <summary>
   ''' Message bridge callback. Its only effect is to stop the refresh wait loop.
   ''' </summary>
   Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
      Dim LastMessageId As String = ""
      Dim rcvArr() As Byte

      rcvArr = UMSRouteObj.Fetch

      ' Only a type-1605 message whose 4-byte field at offset 24 equals the reply id 1562 ends the
      ' wait. Other messages are fetched and ignored.
      If (UMSType = 1605) And (GetNumber(rcvArr, 24, 4)) = PacketReplyId Then
         ExitFlag = True
      End If

   End Sub


   ''' <summary>
   ''' Sends the collateral status request, waits without blocking the UI until the loop is ended,
   ''' then reports the status and fills the grid from the received bytes.
   ''' </summary>
   Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
      Dim SndArr() As Byte
      Dim ReplyArr() As Byte
      Dim rcvByteCount As Integer
      Dim tBtn As New Button
      Dim ErrFlag As Boolean

      ' Disabled because DoEvents in the wait loop still processes clicks, and a second click
      ' would start a nested request.
      btnRefresh.Enabled = False

      '----------BuildSnd Array For our Request----------
      SndArr = GetSendArr(PacketRequestId)

      '----------Dispatch Message To Server & get Return value----------
      Me.Tag = tBtn

      ' Cleared before dispatch so that an empty SocketRcvArr after the wait means no reply data
      ' arrived for this request.
      Init.SocketRcvArr = New Byte(-1) {}

      ' DispatchMsg returns a byte count. Only a count equal to the request length is treated as a
      ' successful send.
      rcvByteCount = MITAREN_MsgBridge.DispatchMsg(SndArr, PacketRequestId, PacketReplyId, Me, False, True)

      If rcvByteCount = SndArr.Length Then

         Call UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Collateral Status Query Sent, Waiting for Reply !")

         ExitFlag = False
         ErrFlag = False

         ' Spins until ExitFlag is set by the matching UMSArrived, by btnCancel or by FormClosing.
         While ExitFlag = False

            If Me.Tag.GetType.IsArray Then

               Dim rArr() As Byte
               rArr = CType(Me.Tag, Byte())
               Me.Tag = New Button

               If ErrFlag = False Then
                  ReDim Preserve ReplyArr(rArr.GetLength(0) - 1)
                  Array.Copy(rArr, 0, ReplyArr, 0, rArr.GetLength(0))
               Else
                  ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + rArr.GetLength(0) - 1)
                  Array.Copy(rArr, 0, ReplyArr, ReplyArr.GetLength(0) - rArr.GetLength(0), rArr.GetLength(0))
               End If

               ErrFlag = True
            End If

            ' Lets queued window events run during the wait, including the Cancel click and form
            ' closing that set ExitFlag.
            Application.DoEvents()
         End While

         ' The reply used from here on comes from Init.SocketRcvArr. ErrFlag is reused to mean
         ' that reply bytes were received.
         ReplyArr = Init.SocketRcvArr
         ErrFlag = IIf(ReplyArr.Length = 0, False, True)

         ' The pending reply entry is removed once the wait ends, whether or not data came back.
         MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)

         If ErrFlag Then

            ' The grid is refilled only when UpdateFBStatus reads the reply as a success.
            ' ConfMainGrid then reapplies column settings to the rebound data.
            If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success Then
               FillGridData(ReplyArr)
               Call ConfMainGrid()
            End If

         Else
            ' A reply with no bytes is still reported as processed, and the grid keeps its
            ' previous rows.
            Call UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Get Collateral Status Query Processed!")
         End If

      Else
         ' The request was not fully sent, so no wait is attempted.
         Call UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
      End If

      ' Re-enabled on every path, including send failure.
      btnRefresh.Enabled = True

   End Sub

   Private Sub BtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrint.Click

      ' The print range is the current selection rectangle, taken from anchor and lead cells.
      With pi
         .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
         .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
         .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
         .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
         ' The header text embeds member and trader codes plus the current date as dd-MM-yyyy and
         ' the time of day, placed between the print formatting codes.
         RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lCollateral Status Report For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
         .Header = RepHeaderStr
      End With
      ' A disposed options form cannot be reused, so a new one is created before this form is
      ' handed over as the print source.
      If printopts.IsDisposed Then
         printopts = New printopts
      End If
      printopts.printingfrm = Me
      printopts.StartPage(Me)

   End Sub

#End Region

   ''' <summary>
   ''' The first refresh runs once the form is visible, so the status labels can be seen during the
   ''' wait loop.
   ''' </summary>
   Private Sub frmCollStatus_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
      btnRefresh_Click(sender, e)

   End Sub

   Private Sub llGrouping_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked

      ' Column formatting is reapplied after grouping changes the sheet.
      Call SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
      Call ConfMainGrid()

   End Sub

   Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged

      ' Applies the grouping policy currently chosen in the combo box to MainGrid.
      Call ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)

   End Sub

   ''' <summary>
   ''' Applies the shared colour scheme to the panels, labels, links, buttons and the grid skin. It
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

      lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
      lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

      Panel3.BackColor = clsCustColor.ActionBar_BackColor

      btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
      btnRefresh.BackColor = clsCustColor.ActionButton_BackColor

      btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
      btnCancel.BackColor = clsCustColor.ActionButton_BackColor

      BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
      BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

      Call clsCustColor.SetGridSkin(MainGrid)

      Return True
   End Function

End Class
