' Shows each trading member's trading limit, the part of it used and what remains, and lets the
' user change one member's limit. When the form is shown, btnRefresh_Click sends a get request
' through MITAREN_MsgBridge. It then loops on Application.DoEvents until ExitFlag is set by a
' matching UMS 1605 message, by TMLmtTimer or by closing the form. FillGridData decodes the reply
' into tmpTable, which is bound to MainGrid, and fills the member total labels. To edit,
' btnChange_Click unlocks one Trading Limit cell; when the grid leaves edit mode, ValidateTMLimit
' checks the value, UpdateTMDet sends it, and CalcRow and CalcTotLimit refresh the derived
' figures. The wait loops share ExitFlag, the form's Tag (a byte array there means a reply has
' arrived) and the timer.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports System.Text
Public Class frmTMLimit

    ''' <summary>
    ''' Listens only for UMS type 1605 (registered in Load). It is added to the bridge's route
    ''' register in Load and removed in FormClosing, so UMSArrived can end the refresh wait only
    ''' while the form is open.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Five-second guard for both wait loops; when it elapses, ExitFlag is set, so a missing reply
    ''' cannot leave a loop spinning forever.
    ''' </summary>
    Private WithEvents TMLmtTimer As New System.Timers.Timer

    ''' <summary>
    ''' Data source of MainGrid. Load creates its columns in the same order as cMainGrid (0 to 4),
    ''' and KeyPress looks up a column by the grid's active column index, so the two orders must
    ''' stay in step.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column of the last cell entered; a change of column clears the type-ahead text in lblSearch.
    ''' </summary>
    Dim LastCol As Integer

    Dim tmpMastCode As String
    Dim FormName As String = "TM Limit"
    ''' <summary>
    ''' ConfMainGrid locks every grid column only while this is True.
    ''' </summary>
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Shared stop signal. Both wait loops end when it becomes True, and it is set by Cancel,
    ''' FormClosing, TMLmtTimer_Elapsed and a matching UMS message.
    ''' </summary>
    Dim ExitFlag As Boolean
    Dim SetExitFlag As Boolean
    Dim OTLHigh As Double
    Dim OTLLow As Double
    ''' <summary>
    ''' Request and reply ids for the set (update) exchange used by UpdateTMDet.
    ''' </summary>
    Dim SetPacketRequestId As Integer = 1211
    Dim SetPacketReplyId As Integer = 1311
    ''' <summary>
    ''' The get reply id is also what UMSRouteObj_UMSArrived compares against the four bytes at
    ''' offset 24 of an incoming 1605 message.
    ''' </summary>
    Dim PacketRequestId As Integer = 1210     'for Get
    Dim PacketReplyId As Integer = 1310       'for Get

    ''' <summary>
    ''' Trading limit of the row, rounded to a whole number, as it stood when Change was pressed.
    ''' ValidateTMLimit compares the new value with it and writes it back when it rejects an edit.
    ''' </summary>
    Dim LastTredLimit As Decimal = 0
    ''' <summary>
    ''' True from Change until Submit or Escape. While it is set, KeyPress skips the type-ahead
    ''' search, so typed characters reach the cell being edited.
    ''' </summary>
    Dim EditModeFlag As Boolean = False
    ''' <summary>
    ''' Row whose limit cell Change unlocked. Submit and Escape relock this row, not the active row,
    ''' because the active row may have moved in the meantime.
    ''' </summary>
    Dim EditRowIndex As Integer = 0



#Region "Evenets"


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ExitFlag = True
        Me.Close()
    End Sub

    Private Sub frmTMLimit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        getFormPosition(Me)

    End Sub


    ''' <summary>
    ''' Sets up labels, the message route, the table schema and the grid binding. No data is loaded
    ''' here; Shown triggers the first refresh.
    ''' </summary>
    Private Sub frmTMLimit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        setFormPosition(Me)
        Call SetColor()
        Dim pCol As New DataColumn
        TextBox1.Text = ""

        lblTotMTLimit.Text = ""
        lblTotTradeLimit.Text = ""
        lblMemberCode.Text = ""
        lblTotAllowLimit.Text = ""
        lblTotFreeLimit.Text = ""


        UMSRouteObj.RegisterUMSType(1605)

        ' Registering the route makes incoming 1605 messages raise UMSArrived on this form;
        ' FormClosing removes the same object.
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Columns are added in the order TMCode, TradeLimit, LimitUsed, AvailableLimit,
        ' LimitUsedPer to match cMainGrid. LimitUsedPer is a String column so that a value such as
        ' ">100" can be held.
        pCol = New DataColumn
        pCol.ColumnName = "TMCode"
        pCol.DataType = System.Type.GetType("System.String")
        pCol.MaxLength = 10
        tmpTable.Columns.Add(pCol)
        pCol = New DataColumn
        pCol.ColumnName = "TradeLimit"
        pCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(pCol)
        pCol = New DataColumn
        pCol.ColumnName = "LimitUsed"
        pCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(pCol)
        pCol = New DataColumn
        pCol.ColumnName = "AvailableLimit"
        pCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(pCol)
        pCol = New DataColumn
        pCol.ColumnName = "LimitUsedPer"
        pCol.DataType = System.Type.GetType("System.String")
        tmpTable.Columns.Add(pCol)


        ' The table is bound before ConfMainGrid so that the grid columns being formatted already
        ' exist; -1 in the next call enables auto-sort on all columns, and the sheet starts sorted
        ' by member code.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        Call ConfMainGrid()

        LastCol = 0

        Dim row As DataRow
    End Sub


    ''' <summary>
    ''' Sets headers, widths and cell types for the five columns; it is run again after each
    ''' successful refresh. Amount columns use whole-number NumberCellTypes with comma separators,
    ''' and Trading Limit is capped at 999999999999. Limit Used(%) gets no numeric cell type, so the
    ''' text "&gt;100" written by CalcRow is shown as is.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim AmtCellType As New NumberCellType
        Dim PercCellType As New NumberCellType
        Dim SymCellType As New NumberCellType
        AmtCellType.DecimalPlaces = 0
        AmtCellType.MaximumValue = 999999999999
        AmtCellType.ShowSeparator = True
        AmtCellType.Separator = ","
        PercCellType.DecimalPlaces = 0
        PercCellType.ShowSeparator = True
        PercCellType.Separator = ","
        SymCellType.DecimalPlaces = 0
        SymCellType.ShowSeparator = True
        SymCellType.Separator = ","
        Dim TradeLImit As New NumberCellType
        TradeLImit.ShowSeparator = True
        TradeLImit.Separator = ","


        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.GroupId).Text = "Trading Member Code"
            .ColumnHeader.Cells(0, cMainGrid.GroupId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.GroupId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.GroupId).Width = 100
            .Columns(cMainGrid.GroupId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.TradeLimit).Text = "Trading Limit"
            .ColumnHeader.Cells(0, cMainGrid.TradeLimit).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.TradeLimit).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeLimit).Width = 110
            .Columns(cMainGrid.TradeLimit).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeLimit).CellType = AmtCellType

            .ColumnHeader.Cells(0, cMainGrid.LimitUsed).Text = "Limit Used"
            .ColumnHeader.Cells(0, cMainGrid.LimitUsed).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.LimitUsed).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.LimitUsed).Width = 110
            .Columns(cMainGrid.LimitUsed).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.LimitUsed).CellType = PercCellType

            .ColumnHeader.Cells(0, cMainGrid.AvailableLimit).Text = "Available Limit"
            .ColumnHeader.Cells(0, cMainGrid.AvailableLimit).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.AvailableLimit).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AvailableLimit).Width = 110
            .Columns(cMainGrid.AvailableLimit).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AvailableLimit).CellType = SymCellType

            .ColumnHeader.Cells(0, cMainGrid.LimitUsedPer).Text = "Limit Used(%)"
            .ColumnHeader.Cells(0, cMainGrid.LimitUsedPer).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.LimitUsedPer).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.LimitUsedPer).Width = 110
            .Columns(cMainGrid.LimitUsedPer).VerticalAlignment = CellVerticalAlignment.Center

        End With
        Call Utility.SetGridRow(MainGrid, 0)
        ' Optional read-only mode: all five columns are locked when tmpChange is set.
        If tmpChange = True Then
            With MainGrid.Sheets(0)
                .Columns(cMainGrid.GroupId).Locked = True
                .Columns(cMainGrid.TradeLimit).CellType = AmtCellType
                .Columns(cMainGrid.TradeLimit).Locked = True
                .Columns(cMainGrid.LimitUsed).Locked = True
                .Columns(cMainGrid.AvailableLimit).Locked = True
                .Columns(cMainGrid.LimitUsedPer).Locked = True
            End With

        End If
    End Function



    ''' <summary>
    ''' Fires when the user finishes editing a cell, which is how an edited limit gets submitted. If
    ''' validation passes, the new value is sent, then the row and the totals are recomputed. If it
    ''' fails, btnChange_Click is run; while the caption reads Submit, this relocks the edited row
    ''' and restores the Change caption.
    ''' </summary>
    Private Sub MainGrid_EditModeOff(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainGrid.EditModeOff
        If ValidateTMLimit() = True Then
            Call UpdateTMDet()
            Call CalcRow(MainGrid.Sheets(0).ActiveRowIndex)
            Call CalcTotLimit()
        Else
            Call btnChange_Click(btnChange, New System.EventArgs)
        End If
    End Sub

    Private Sub MainGrid_EditModeOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainGrid.EditModeOn
        ' Captures the Trading Limit (column 1) of the active row as editing starts.
        OTLHigh = MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, 1).Value
    End Sub


    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown

        ' Ctrl+F opens the grid's own search dialog on the active sheet.
        If e.Control = True And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If

        If e.KeyCode = Keys.Escape Then
            btnChange.Text = "C&hange"
            ' Escape relocks the limit cell of the row unlocked by Change and resets the button
            ' text without sending anything.
            MainGrid.Sheets(0).Cells(EditRowIndex, 1).Locked = True
            MainGrid.Sheets(0).Cells(EditRowIndex, 1).BackColor = Color.White
            EditModeFlag = False
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search on the active column, with the typed prefix kept in lblSearch. For String
    ''' columns, tmpTable.Select finds rows whose value starts with the prefix, sorted ascending;
    ''' the grid is then searched for the first match's value and that row is made active. Other
    ''' columns are searched by the grid directly, and an RIdx of -1 means nothing was found.
    ''' Backspace shortens the prefix and searches again.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim CIdx As Integer
        Dim RIdx As Integer
        Dim DR As DataRow()
        ' The column name comes from tmpTable by the grid's column index, so this depends on the
        ' grid and table columns keeping the same order.
        Dim ColumnName As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            Case Microsoft.VisualBasic.ChrW(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(ColumnName).DataType.Name = "String" Then
                        ' The prefix is escaped before it goes into the LIKE filter, and *
                        ' supplies the "starts with" match.
                        DR = tmpTable.Select(ColumnName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColumnName & " Asc")
                        If DR.Length > 0 Then
                            MainGrid.Search(0, DR(0)(ColumnName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RIdx, CIdx)
                            MainGrid.Sheets(0).ActiveRowIndex = RIdx
                        End If
                    Else
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RIdx, CIdx)
                        If Not RIdx = -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = RIdx
                        End If
                    End If
                End If
            Case Else
                ' Typing is ignored for search while a limit cell is being edited.
                If EditModeFlag = False Then
                    lblSearch.Text = lblSearch.Text & e.KeyChar
                    If tmpTable.Columns(ColumnName).DataType.Name = "String" Then
                        DR = tmpTable.Select(ColumnName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColumnName & " Asc")
                        If DR.Length > 0 Then
                            MainGrid.Search(0, DR(0)(ColumnName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RIdx, CIdx)
                            MainGrid.Sheets(0).ActiveRowIndex = RIdx
                        Else
                            ' No row matches, so the character just added is dropped and lblSearch
                            ' keeps only a prefix that matched; for example, "A1" plus "x" with no
                            ' code starting "A1x" leaves "A1".
                            lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                        End If
                    Else
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RIdx, CIdx)
                        If Not RIdx = -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = RIdx
                        Else
                            lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                        End If
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Makes a typed prefix literal inside a DataTable LIKE expression. [, ], * and % are each
    ''' wrapped in brackets so that they are not read as wildcards, and a single quote is doubled
    ''' because the value sits inside quotes in the filter. Example: A*B' becomes A[*]B''.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal Value As String) As String
        Dim sb As New StringBuilder
        For Each ch As Char In Value
            Select Case ch
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[" & ch & "]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Clears the search prefix only when the column changes, so a prefix typed in one column is
    ''' never matched against another.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If Not LastCol = e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link text holds the state: "Apply Filter" turns auto-filter on for every column and
    ''' changes the text to "Remove Filter", and the reverse turns it off.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' One handler for all six export menu items. It builds a list of the five grid column
    ''' captions, in grid order, plus an unnamed first column. That list, the sender, the form name
    ''' and tmpTable are passed to SetExportFlagTrue, and then the default frmExport instance is
    ''' shown modally.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim j As Integer
        Dim fobj As New frmExport
        Dim pCol As New DataColumn
        Dim row As DataRow

        Dim tmpRptColTable As New DataTable
        pCol = New DataColumn
        pCol.ColumnName = " "
        tmpRptColTable.Columns.Add(pCol)
        pCol = New DataColumn
        pCol.ColumnName = "ColName"
        pCol.DataType = System.Type.GetType("System.String")
        pCol.MaxLength = 50
        tmpRptColTable.Columns.Add(pCol)

        row = tmpRptColTable.NewRow()
        row("ColName") = "Trading Member Code"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Trading Limit"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Limit Used"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Available Limit"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Limit Used(%)"
        tmpRptColTable.Rows.Add(row)

        Call SetExportFlagTrue(sender, FormName, tmpRptColTable, tmpTable)
        frmExport.ShowDialog()

    End Sub

    'Export to XML
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim fobj As New frmExport
        Dim pCol As New DataColumn
        Dim row As DataRow


        Dim tmpRptColTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        pCol = New DataColumn
        pCol.ColumnName = " "
        tmpRptColTable.Columns.Add(pCol)
        pCol = New DataColumn
        pCol.ColumnName = "ColName"
        pCol.DataType = System.Type.GetType("System.String")
        pCol.MaxLength = 50
        tmpRptColTable.Columns.Add(pCol)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Trading Member Code"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Trading Limit"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Limit Used"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Available Limit"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Limit Used(%)"
        tmpRptColTable.Rows.Add(row)

        ' Every caption row in ExpGrid gets its first cell set True, and the flags choose XML
        ' output for tmpTable.
        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpRptColTable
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

    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Range As FarPoint.Win.Spread.Model.CellRange
        Dim i As Integer
        Dim fobj As New frmExport
        Dim pCol As New DataColumn
        Dim row As DataRow

        Dim tmpRptColTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        pCol = New DataColumn
        pCol.ColumnName = " "
        tmpRptColTable.Columns.Add(pCol)
        pCol = New DataColumn
        pCol.ColumnName = "ColName"
        pCol.DataType = System.Type.GetType("System.String")
        pCol.MaxLength = 50
        tmpRptColTable.Columns.Add(pCol)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Trading Member Code"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Trading Limit"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Limit Used"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Available Limit"
        tmpRptColTable.Rows.Add(row)
        row = tmpRptColTable.NewRow()
        row("ColName") = "Limit Used(%)"
        tmpRptColTable.Rows.Add(row)

        ' Same set-up as the XML export, but the flags choose Excel with headers.
        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpRptColTable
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

    ''' <summary>
    ''' Sends the get request and waits for its reply. The button is disabled during the wait
    ''' because DoEvents would otherwise let a second click start a nested request.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        btnRefresh.Enabled = False

        ' The timer is started when the query is sent and restarted on the first reply fragment.
        TMLmtTimer.Interval = 5000
        TMLmtTimer.Stop()
        Dim SendArr() As Byte = GetSendArr(PacketRequestId)
        Dim tmpReplyArr() As Byte
        ' A Button in Tag is a placeholder: while Tag is not an array, no reply fragment has
        ' arrived.
        Tag = New Button
        Dim bytesent As Integer
        ' Reset to empty before sending; after the wait, an empty Init.SocketRcvArr means no reply
        ' arrived.
        Init.SocketRcvArr = New Byte(-1) {}
        bytesent = MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        Dim CompleteReplyArr() As Byte
        ' The request counts as sent only if DispatchMsg reports the whole array as sent.
        If bytesent = SendArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Trading Member Collateral Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim RepReceived As Boolean = False
            TMLmtTimer.Start()

            ' The loop ends only when ExitFlag is set. That happens on Close, on a UMS 1605
            ' message carrying PacketReplyId, or when TMLmtTimer elapses after the send or the
            ' first reply fragment.
            ' DoEvents keeps those handlers running meanwhile.
            While ExitFlag = False

                ' Each byte array found in Tag is one reply fragment. Tag is reset at once so the
                ' same fragment is not taken twice. The first fragment starts CompleteReplyArr,
                ' and later ones are appended; for example, 512 bytes and then 300 bytes give 812
                ' bytes, with the second copied at offset 512. The timer restarts after each
                ' fragment, so the wait times out five seconds after the latest one.
                If Tag.GetType.IsArray Then
                    tmpReplyArr = Tag
                    Tag = New Button
                    If RepReceived = False Then
                        TMLmtTimer.Stop()
                        ReDim Preserve CompleteReplyArr(0 To tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, CompleteReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve CompleteReplyArr(0 To CompleteReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, CompleteReplyArr, CompleteReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    RepReceived = True
                    TMLmtTimer.Start()
                End If

                Application.DoEvents()
            End While

            TMLmtTimer.Stop()
            ' The reply that gets decoded is taken from Init.SocketRcvArr, and its length decides
            ' whether anything was received.
            CompleteReplyArr = SocketRcvArr
            RepReceived = IIf(CompleteReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)

            If RepReceived = True Then
                ' Only a reply whose status decodes as success is loaded into the grid;
                ' ConfMainGrid then re-applies the column set-up.
                If UpdateFBStatus(lblReplyImage, lblReplyText, CompleteReplyArr) = eFBStatus.eFBStatus_Success Then
                    Call FillGridData(CompleteReplyArr)
                    Call ConfMainGrid()
                End If
            Else
                ' An empty reply is reported as processed, not as an error.
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Trading Member Collateral Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds tmpTable from a get reply. Member totals come from the header at the FldReply
    ''' offsets, and TotRows comes from GetDLRows. Every amount travels as two 4-byte integers, each
    ''' divided by 10 and combined as high * 10^7 + low. Example: high 25 and low 1,234,560 give 2.5
    ''' * 10^7 + 123,456 = 25,123,456.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim pCol As New DataColumn
        Dim TotRows, i, inc, n As Integer
        Dim row As DataRow
        Dim tmpchar As String
        Dim TotAlloc As Double = 0
        Dim TotMTLimit As Double = 0
        Dim TotFree As Double = 0
        Dim tmpPriceLimit1 As Double '//Trading Limit High Price
        Dim tmpPriceLimit2 As Double '//Trading Limit Low Price
        Dim tmpmarketlimit1 As Double  '//Trading Limit Used high
        Dim tmpmarketlimit2 As Double  '//Trading Limit Used Low
        Dim TotMemLimitUsed As Double = 0
        Dim TradeLimitUsed1 As Double = 0
        Dim TradeLimitUsed2 As Double = 0
        Dim TradeLimit1 As Double = 0
        Dim TradeLimit2 As Double = 0
        '------------------------- clear the table before adding new records
        tmpTable.Rows.Clear()
        '------------- end here ---------------------

        TotRows = GetDLRows(ReplyArr, 70)

        inc = FldReply.TotSize + 0
        Dim packetcount As Integer = GetNumber(ReplyArr, FldReply.MsgType, 4)
        Dim ErrorCode As Integer = GetNumber(ReplyArr, FldReply.MsgTag, 4)
        Dim ResultsType As Integer = GetNumber(ReplyArr, FldReply.RepCode, 4)
        Dim BrokRec As String = Encoding.UTF8.GetString(ReplyArr, FldReply.RepText, 40)
        Dim ExpTime As String = Utility.GetTrimmedStr(BrokRec)
        Dim mMemberCode As String = ""
        Dim mTraderCode As String = ""
        Dim mTotNoOfGr As Integer = 0

        mMemberCode = Encoding.UTF8.GetString(ReplyArr, FldReply.MemberCode, 7)
        mMemberCode = Utility.GetTrimmedStr(mMemberCode)

        mTraderCode = Encoding.UTF8.GetString(ReplyArr, FldReply.TraderCode, 7)
        mTraderCode = Utility.GetTrimmedStr(mTraderCode)

        mTotNoOfGr = GetNumber(ReplyArr, FldReply.NoofGroup, 4)

        ' A reply longer than 512 bytes has its member limit fields read 512 bytes further in than
        ' the FldReply offsets.
        If ReplyArr.Length > 512 Then
            TradeLimit1 = GetNumber(ReplyArr, FldReply.MemberTradingLimitLow + 512, 4) / 10
            TradeLimit2 = GetNumber(ReplyArr, FldReply.MemberTradingLimithigh + 512, 4) / 10
            TotMTLimit = (Val(TradeLimit2) * 10 ^ 7) + Val(TradeLimit1)


            TradeLimitUsed1 = GetNumber(ReplyArr, FldReply.MemTradeLimitUsedLow + 512, 4) / 10
            TradeLimitUsed2 = GetNumber(ReplyArr, FldReply.MemTradeLimitUsedhigh + 512, 4) / 10
            TotMemLimitUsed = (Val(TradeLimitUsed2) * 10 ^ 7) + Val(TradeLimitUsed1)
        Else
            TradeLimit1 = GetNumber(ReplyArr, FldReply.MemberTradingLimitLow, 4) / 10
            TradeLimit2 = GetNumber(ReplyArr, FldReply.MemberTradingLimithigh, 4) / 10
            TotMTLimit = (Val(TradeLimit2) * 10 ^ 7) + Val(TradeLimit1)

            TradeLimitUsed1 = GetNumber(ReplyArr, FldReply.MemTradeLimitUsedLow, 4) / 10
            TradeLimitUsed2 = GetNumber(ReplyArr, FldReply.MemTradeLimitUsedhigh, 4) / 10
            TotMemLimitUsed = (Val(TradeLimitUsed2) * 10 ^ 7) + Val(TradeLimitUsed1)
        End If
        ' The Limit Used total is rounded to a whole number before it is formatted.
        lblMemberCode.Text = mMemberCode.ToString
        lblTotMTLimit.Text = Format$(TotMTLimit, "###,###,###,##0.00")
        lblTotTradeLimit.Text = Format$(Math.Round(TotMemLimitUsed, 0), "###,###,###,##0.00")


        ' One record per member. The code is 7 bytes at +16, the limit is high at +4 and low at
        ' +0, and the used amount is high at +12 and low at +8.
        For n = 1 To TotRows

            tmpPriceLimit1 = 0
            tmpPriceLimit2 = 0
            tmpmarketlimit1 = 0
            tmpmarketlimit2 = 0

            row = tmpTable.NewRow()
            row("TMCode") = Utility.GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, inc + 16, 7))
            'TL
            tmpPriceLimit1 = GetNumber(ReplyArr, inc + 4, 4) / 10
            tmpPriceLimit2 = GetNumber(ReplyArr, inc + 0, 4) / 10
            tmpmarketlimit1 = GetNumber(ReplyArr, inc + 12, 4) / 10
            tmpmarketlimit2 = GetNumber(ReplyArr, inc + 8, 4) / 10

            ' Same high * 10^7 + low rebuild as the member totals; the bytes at +4 and +12 carry
            ' the 10^7 part.
            row("TradeLimit") = Val(tmpPriceLimit1) * 10 ^ 7 + Val(tmpPriceLimit2)
            row("LimitUsed") = Val(tmpmarketlimit1) * 10 ^ 7 + Val(tmpmarketlimit2)

            row("AvailableLimit") = Val(row("TradeLimit")) - Val(row("LimitUsed"))

            ' A zero trading limit leaves LimitUsedPer empty here; CalcRow later sets it to 0.
            If Not Val(row("TradeLimit")) = 0 Then
                row("LimitUsedPer") = (Val(row("LimitUsed")) / Val(row("TradeLimit"))) * 100
            End If

            TotAlloc = TotAlloc + Val(row("TradeLimit"))
            tmpTable.Rows.Add(row)
            ' Records are 24 bytes apart (FldReplyDet.TotSize + 1). After every 17th record, inc
            ' jumps to the next packet's detail area: for n = 17, inc = RepPacketSize + 88, which
            ' skips that packet's 88-byte header.
            inc = inc + FldReplyDet.TotSize + 1
            If (n Mod 17) = 0 Then
                inc = ((n / 17) * RepPacketSize) + FldReply.TotSize
            End If
        Next

        ' CalcTotLimit, called at the end, rewrites lblTotAllowLimit and lblTotFreeLimit from the
        ' grid.
        lblTotAllowLimit.Text = Format$(TotAlloc, "###,###,###,##0.00")
        TotFree = Val(lblTotMTLimit.Text) - Val(lblTotAllowLimit.Text)
        lblTotFreeLimit.Text = Format$(TotFree, "###,###,###,##0.00")


        With MainGrid.Sheets(0)

            ' CalcRow replaces the AvailableLimit and percentage values computed above, capping
            ' available at 0 and writing ">100" for rows that are over their limit.
            For i = 0 To .Rows.Count - 1
                Call CalcRow(i)
            Next
            Call CalcTotLimit()
        End With

    End Sub

    ''' <summary>
    ''' Any 1605 message is fetched, but only one whose four bytes at offset 24 equal PacketReplyId
    ''' sets ExitFlag. Both wait loops watch that flag.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim tmpArr() As Byte
        Dim tmpText As String = ""
        tmpArr = UMSRouteObj.Fetch()
        If UMSType = 1605 And GetNumber(tmpArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

#End Region

#Region "Update Logic"
    ''' <summary>
    ''' Two-state toggle driven by the button caption. "C&amp;hange" saves the current limit and
    ''' row, unlocks and highlights column 1 of that row, moves focus there and enters edit mode.
    ''' "Submit" relocks that row and leaves edit mode. Nothing is sent from here; sending happens
    ''' when the grid leaves edit mode.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click

        Dim CurRow As Integer
        CurRow = MainGrid.Sheets(0).ActiveRowIndex
        If btnChange.Text = "C&hange" Then
            btnChange.Text = "Submit"
            LastTredLimit = Math.Round(MainGrid.Sheets(0).Cells(CurRow, 1).Value, 0)
            EditRowIndex = CurRow
            MainGrid.Sheets(0).Cells(CurRow, 1).Locked = False
            MainGrid.Sheets(0).Cells(CurRow, 1).BackColor = defBackColorEdit
            MainGrid.Sheets(0).SetActiveCell(CurRow, 1)
            MainGrid.Focus()
            EditModeFlag = True
        ElseIf btnChange.Text = "Submit" Then
            btnChange.Text = "C&hange"
            MainGrid.Sheets(0).Cells(EditRowIndex, 1).Locked = True
            MainGrid.Sheets(0).Cells(EditRowIndex, 1).BackColor = Color.White
            EditModeFlag = False

        End If
    End Sub

    ''' <summary>
    ''' Writes a text dump of tmp into TextBox1. For each offset from 0 to 101, it shows two integer
    ''' reads of the same four bytes and a trimmed 12-byte string. tmp therefore needs at least 113
    ''' bytes.
    ''' </summary>
    Public Function ABC2(ByVal tmp() As Byte)
        TextBox1.Text = ""

        Dim TmpCode As String
        Dim i, j As Integer
        Dim inc As Integer
        For inc = 0 To 101

            i = GetNumber(tmp, inc + 0, 4)
            j = GetNumber(tmp, inc + 0, 4)
            TmpCode = Encoding.UTF8.GetString(tmp, inc + 0, 12)
            TmpCode = GetTrimmedStr(TmpCode)

            TextBox1.Text &= inc.ToString + "  Integer " + i.ToString + "  Integer " + j.ToString + "  String " + TmpCode + vbCrLf
        Next

    End Function


    ''' <summary>
    ''' Sends the active row's new trading limit and waits for the reply. The value is multiplied by
    ''' 10 and split into low and high parts, the inverse of the FillGridData decode. Example:
    ''' 25,123,456 becomes 251,234,560, so high = 25 and low = 1,234,560.
    ''' </summary>
    Private Sub UpdateTMDet()
        btnChange.Enabled = False

        Dim SendArr() As Byte = Utility.GetSendArr(SetPacketRequestId)

        Dim tmpReplyArr() As Byte
        Dim bytesent As Integer
        Dim CalVal As Double
        Dim IntArr() As Byte
        Dim tmpLimit As Long

        CalVal = MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, 1).Value * 10

        ' The high part is floor(CalVal / 10^7), and the low part is what remains after high *
        ' 10^7 is taken off.
        tmpLimit = CType(Int(Val(CalVal) / 10 ^ 7), Long)
        tmpLimit = Val(CalVal) - Val(tmpLimit * 10000000)
        tmpLimit = CInt(tmpLimit)
        IntArr = Utility.GetInt2ByteArr(tmpLimit)

        Array.Copy(IntArr, 0, SendArr, cSendArrOffset + 0, 4)

        tmpLimit = CType(Int(Val(CalVal) / 10 ^ 7), Long)
        IntArr = Utility.GetInt2ByteArr(tmpLimit)

        Array.Copy(IntArr, 0, SendArr, cSendArrOffset + 4, 4)

        ' The member code is trimmed, padded to 7 characters, and only 7 bytes are copied in after
        ' the two amounts.
        IntArr = System.Text.Encoding.UTF8.GetBytes(Trim(MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, 0).Text).PadRight(7))
        Array.Copy(IntArr, 0, SendArr, cSendArrOffset + 8, 7)


        Tag = New Button
        bytesent = MITAREN_MsgBridge.DispatchMsg(SendArr, SetPacketRequestId, SetPacketReplyId, Me, True, True)
        If bytesent = SendArr.Length Then
            btnChange.Enabled = False

            lblReplyText.Text = "Get Trading Member Collateral Change Query Sent, Waiting for Reply !"
            ' This wait ends when a byte array is stored in Tag, when TMLmtTimer elapses or when
            ' the form closes.
            ExitFlag = False
            TMLmtTimer.Interval = 5000
            TMLmtTimer.Start()
            ' Waits until a byte array lands in Tag or ExitFlag is set.
            Do While Tag.GetType.IsArray = False And ExitFlag = False
                Application.DoEvents()
            Loop
            TMLmtTimer.Stop()

            If Tag.GetType.IsArray Then
                tmpReplyArr = Tag
                Tag = Nothing
                btnChange.Enabled = True
                ' The reply's status is decoded; FillUpdateTMDet is called only on success.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, tmpReplyArr) = eFBStatus.eFBStatus_Success Then
                    Call FillUpdateTMDet(tmpReplyArr)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "No Reply Received, Try Again !")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' This runs whether or not the send worked; while the caption reads Submit, it relocks the
        ' edited row and restores the Change caption.
        btnChange_Click(btnChange, New System.EventArgs)
        btnChange.Enabled = True

    End Sub

    Private Sub FillUpdateTMDet(ByRef tReplyArr() As Byte)

    End Sub

#End Region

    ''' <summary>
    ''' The first refresh runs on Shown, so the query starts only after the form has first been
    ''' displayed.
    ''' </summary>
    Private Sub frmTMLimit_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Call btnRefresh_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Checks the active row's new trading limit against LastTredLimit. A decrease below Limit Used
    ''' asks for confirmation; answering No restores the old value and returns False. An equal or
    ''' higher value must not exceed the member's total limit, read from lblTotMTLimit with commas
    ''' removed. Example: a total of 25,123,456.00 rejects 30,000,000 and restores the old value.
    ''' </summary>
    Public Function ValidateTMLimit() As Boolean

        Dim RtrnVal As Boolean = True
        Dim TmpTrdLimit, TmpLimitUsed As Decimal
        Dim msg As String

        With MainGrid.Sheets(0)

            TmpTrdLimit = .Cells(.ActiveRowIndex, 1).Value
            TmpLimitUsed = Math.Round(.Cells(.ActiveRowIndex, 2).Value, 0)

            ' A decrease that stays at or above Limit Used is accepted without a prompt.
            If TmpTrdLimit < LastTredLimit Then
                If TmpTrdLimit < TmpLimitUsed Then

                    msg = "Limit Used [" & TmpLimitUsed & "] is > Trading Limit [" & TmpTrdLimit & "]." & vbCrLf
                    msg &= "Do you want to Reduced the Limit?"
                    If MsgBox(msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Caution") = MsgBoxResult.No Then
                        .Cells(.ActiveRowIndex, 1).Value = LastTredLimit
                        Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Operation cancelled by user.")
                        RtrnVal = False
                    End If
                End If
            Else
                If TmpTrdLimit > Val(Replace(lblTotMTLimit.Text, ",", "")) Then
                    .Cells(.ActiveRowIndex, 1).Value = LastTredLimit
                    Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Total Requirment > CM's Effective limit.")
                    RtrnVal = False
                End If
            End If
        End With

        Return RtrnVal
    End Function

    ''' <summary>
    ''' Recomputes the derived columns of one row from its rounded limit and usage. If usage exceeds
    ''' the limit, Available is 0 and the percentage shows "&gt;100". Otherwise Available is the
    ''' difference and the percentage is rounded to 3 decimals, or 0 when the limit is 0. Example: a
    ''' limit of 200,000 with 50,000 used gives 150,000 available and 25.
    ''' </summary>
    Public Function CalcRow(ByVal PassRowIndx As Integer)
        Dim TmpTrdLimit, TmpLimitUsed As Decimal
        TmpTrdLimit = 0
        TmpLimitUsed = 0
        With MainGrid.Sheets(0)

            TmpTrdLimit = Math.Round(.Cells(PassRowIndx, cMainGrid.TradeLimit).Value, 0)
            TmpLimitUsed = Math.Round(.Cells(PassRowIndx, cMainGrid.LimitUsed).Value, 0)

            If TmpLimitUsed > TmpTrdLimit Then
                .Cells(PassRowIndx, cMainGrid.AvailableLimit).Value = 0
                .Cells(PassRowIndx, cMainGrid.LimitUsedPer).Text = ">100"
            Else
                .Cells(PassRowIndx, cMainGrid.AvailableLimit).Value = TmpTrdLimit - TmpLimitUsed
                If Not TmpTrdLimit = 0 Then
                    .Cells(PassRowIndx, cMainGrid.LimitUsedPer).Value = Math.Round(TmpLimitUsed * 100 / TmpTrdLimit, 3)
                Else
                    .Cells(PassRowIndx, cMainGrid.LimitUsedPer).Value = 0
                End If
            End If


        End With
    End Function
    ''' <summary>
    ''' Allocated total is the sum over rows of the larger of limit and usage, each rounded, so an
    ''' over-used row counts by its usage. Example: rows (100, used 150) and (300, used 0) give 450.
    ''' Free is the member total minus that sum and can fall below zero.
    ''' </summary>
    Public Function CalcTotLimit()
        Dim TmpIndx As Integer = 0
        Dim TotAlloc As Decimal = 0
        With MainGrid.Sheets(0)
            For TmpIndx = 0 To .Rows.Count - 1
                TotAlloc += IIf(.Cells(TmpIndx, cMainGrid.LimitUsed).Value > .Cells(TmpIndx, cMainGrid.TradeLimit).Value, Math.Round(.Cells(TmpIndx, cMainGrid.LimitUsed).Value, 0), Math.Round(.Cells(TmpIndx, cMainGrid.TradeLimit).Value, 0))
            Next
        End With
        lblTotAllowLimit.Text = Format$(TotAlloc, "###,###,###,##0.00")
        lblTotFreeLimit.Text = Format$(Val(Replace(lblTotMTLimit.Text, ",", "")) - TotAlloc, "###,###,###,##0.00")
    End Function

    ''' <summary>
    ''' Applies the shared clsCustColor scheme to the panels, labels, buttons and grid; the function
    ''' always returns True.
    ''' </summary>
    Public Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor

        LinkLabel1.ForeColor = clsCustColor.Link_ForeColor
        LinkLabel1.BackColor = clsCustColor.Link_BackColor
        LinkLabel1.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        LinkLabel1.ActiveLinkColor = clsCustColor.Link_ActiveColor
        LinkLabel1.LinkColor = clsCustColor.Link_LinkColor
        LinkLabel1.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor

        Panel5.BackColor = clsCustColor.MemberLimit_Panel_BackColor


        Label2.ForeColor = clsCustColor.Label_MemLimit_ForeColor
        Label2.BackColor = clsCustColor.Label_MemLimit_BackColor

        Label4.ForeColor = clsCustColor.Label_MemLimit_ForeColor
        Label4.BackColor = clsCustColor.Label_MemLimit_BackColor

        Label7.ForeColor = clsCustColor.Label_MemLimit_ForeColor
        Label7.BackColor = clsCustColor.Label_MemLimit_BackColor


        lblMemberCode.ForeColor = clsCustColor.Label_Res_MemLimit_ForeColor
        lblMemberCode.BackColor = clsCustColor.Label_Res_MemLimit_BackColor

        lblTotTradeLimit.ForeColor = clsCustColor.Label_Res_MemLimit_ForeColor
        lblTotTradeLimit.BackColor = clsCustColor.Label_Res_MemLimit_BackColor

        lblTotMTLimit.ForeColor = clsCustColor.Label_Res_MemLimit_ForeColor
        lblTotMTLimit.BackColor = clsCustColor.Label_Res_MemLimit_BackColor

        Panel4.BackColor = clsCustColor.RegularPanel_BackColor

        Label8.ForeColor = clsCustColor.Label_Heading_ForeColor
        Label8.BackColor = clsCustColor.Label_Heading_BackColor

        Panel6.BackColor = clsCustColor.ActionBar_BackColor
        Label12.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label12.BackColor = clsCustColor.Label_MTM_BackColor


        Label10.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label10.BackColor = clsCustColor.Label_MTM_BackColor

        lblTotAllowLimit.ForeColor = clsCustColor.Label_Res_MemLimit_ForeColor
        lblTotAllowLimit.BackColor = clsCustColor.Label_Res_MemLimit_BackColor

        lblTotFreeLimit.ForeColor = clsCustColor.Label_Res_MemLimit_ForeColor
        lblTotFreeLimit.BackColor = clsCustColor.Label_Res_MemLimit_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor

        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        btnChange.ForeColor = clsCustColor.ActionButton_ForeColor
        btnChange.BackColor = clsCustColor.ActionButton_BackColor

        TextBox1.ForeColor = clsCustColor.Text_ActionBar_ForeColor
        TextBox1.BackColor = clsCustColor.Text_ActionBar_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Call clsCustColor.SetGridSkin(MainGrid)

        Return True

    End Function

    Private Sub TMLmtTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles TMLmtTimer.Elapsed
        ' Stopping here makes the timer fire once per Start, even though a System.Timers.Timer
        ' repeats by default.
        TMLmtTimer.Stop()
        ExitFlag = True

    End Sub

#Region "FBUMS Interface"
    ''' <summary>
    ''' Byte offsets in the header of a get reply. TotSize (88) is where the first member record
    ''' begins, and PacketRepCount matches the 17 records per packet that FillGridData uses as a
    ''' literal.
    ''' </summary>
    Enum FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        NoofGroup = 68
        MemberTradingLimitLow = 72
        MemberTradingLimithigh = 76
        MemTradeLimitUsedLow = 80
        MemTradeLimitUsedhigh = 84
        TotSize = 88

        PacketRepCount = 17
    End Enum

    ''' <summary>
    ''' Layout of one member record, 23 bytes ending with the 7-byte code at 16. FillGridData steps
    ''' 24 bytes per record.
    ''' </summary>
    Enum FldReplyDet
        TMLimitLow = 0
        TMLimitHigh = 4
        TMUsedLow = 8
        TMUsedHigh = 12
        TMCode = 16
        TotSize = 23


    End Enum

    ''' <summary>
    ''' Offsets of a set layout: the low limit is placed before the high limit, followed by a 7-byte
    ''' member code.
    ''' </summary>
    Enum SetFldReply
        MsgType = 0
        MsgTag = 4
        TradingLimitLow = 8
        TradingLimithigh = 12
        TMCode = 16
        TotSize = 23
    End Enum

    ''' <summary>
    ''' Offsets of a set reply layout: a 40-byte text field followed by member and trader codes and
    ''' the two limit parts.
    ''' </summary>
    Enum SetFldReplyDet
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        ReplyText = 12
        MemberCode = 52
        TraderCode = 59
        TradingLimitLow = 66
        TradingLimithigh = 70
        TotSize = 74

    End Enum
#End Region

    ''' <summary>
    ''' Grid column indexes, in the same order as the tmpTable columns. The literal indexes 0, 1 and
    ''' 2 used elsewhere stand for GroupId, TradeLimit and LimitUsed.
    ''' </summary>
    Enum cMainGrid
        GroupId = 0
        TradeLimit = 1
        LimitUsed = 2
        AvailableLimit = 3
        LimitUsedPer = 4
        TotCols = 5
    End Enum

End Class
