' Fetches the exchange calendar from the server and shows it in a Spread grid, with keyboard
' search, auto-filter, grouping, export and print on top. When the form is shown, or Refresh is
' clicked, a request packet is dispatched and the form pumps the message loop until a type 1605
' notification carries the matching reply id, or until the user cancels. The collected reply is
' parsed as fixed-width records into tmpTable, which is the grid's data source and also feeds the
' exporters. Load must run first: it registers the notification route and builds the table columns
' that FillGridData fills by name. FormClosing unregisters the route and ends any pending wait
' through ExitFlag.
Imports FarPoint.Win.Spread

Public Class frmQR_ExchCalendar

    Private tmpTable As New DataTable
    Public WithEvents UMSRouteObj As New UMSRoute

    ''' <summary>
    ''' Byte offsets into the reply header. NoOfDt is read for the record count, and records start
    ''' at byte 72, which equals TotSize. PacketRepCount matches the 13 records per packet that
    ''' FillGridData assumes.
    ''' </summary>
    Enum FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        NoOfDt = 70
        TotSize = 72
        PacketRepCount = 13
    End Enum

    ''' <summary>
    ''' Byte layout of one 32-byte calendar record: an 11-byte date at 0, a 20-byte reason at 11 and
    ''' a 1-byte working-day flag at 31.
    ''' </summary>
    Enum FldReplyDet
        RDate = 0
        Reason = 11
        WokingDays = 31
        TotSize = 32
    End Enum

    ''' <summary>
    ''' Grid column order. It must match the order of the tmpTable columns, because ConfMainGrid
    ''' mixes these names with literal indexes 0 to 3.
    ''' </summary>
    Enum cMainGrid
        Occation
        ODate
        Day
        MarketOpen
        TotCols
    End Enum

    ''' <summary>
    ''' Column in which the current lblSearch prefix was typed. Moving to another column resets the
    ''' prefix.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim FormName As String = "Exchange Calendar"
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Shared between the refresh wait loop and the handlers that end it (UMS arrival, Cancel,
    ''' FormClosing).
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Request id sent by DispatchMsg. The reply id is also compared against bytes 24 to 27 of the
    ''' arriving UMS packet.
    ''' </summary>
    Dim PacketRequestId As Integer = 1456
    Dim PacketReplyId As Integer = 1556

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ExitFlag = True
        Me.Close()
    End Sub

    Private Sub frmQR_ExchCalendar_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Call Utility.getFormPosition(Me)
        Call SetColor()
        ' Ends any pending refresh wait and stops message delivery to this closing form.
        ExitFlag = True
        ' Paired with the Add in Load, so the bridge stops raising UMSArrived on a closed form.
        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    Private Sub frmQR_ExchCalendar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Utility.setFormPosition(Me)

        Dim tmpColumn As New DataColumn
        ' The route listens only for type 1605. UMSRouteObj_UMSArrived checks this type again
        ' before ending the wait.
        UMSRouteObj.RegisterUMSType(1605)
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Column names here are the keys FillGridData writes to and the names KeyPress searches
        ' by. The String lengths cap the stored text.
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "Occasion"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 20
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "ODate"
        tmpColumn.DataType = System.Type.GetType("System.DateTime")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "Day"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "MarketOpen"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 3
        tmpTable.Columns.Add(tmpColumn)

        ' Binding before ConfMainGrid lets the header texts, widths and date cell type apply to
        ' the bound columns. Auto-sort starts on the Occasion column.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        ConfMainGrid()
        LastCol = 0

        Dim NewDateRow As DataRow

    End Sub


    ''' <summary>
    ''' Lays out the single header row, column widths, alignment and the date display format. Tab
    ''' and Escape are mapped to no action while focus is inside the grid. It runs on Load, after
    ''' each successful refresh and after a grouping change, so the layout is set again after those
    ''' changes.
    ''' </summary>
    Public Function ConfMainGrid() As Object
        Dim DateCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim tmpkeyMap As New FarPoint.Win.Spread.InputMap


        tmpkeyMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        tmpkeyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        tmpkeyMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        tmpkeyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' The date column displays as a two-digit day, the short month name and a four-digit year,
        ' whatever the cell's underlying DateTime value is.
        DateCellType.DateTimeFormat = CellType.DateTimeFormat.UserDefined
        DateCellType.UserDefinedFormat = "dd MMM, yyyy"

        With MainGrid.Sheets(0)

            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.Occation).Text = "Occasion"
            .ColumnHeader.Cells(0, cMainGrid.Occation).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Occation).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 200
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ODate).Text = "Occasion Date"
            .ColumnHeader.Cells(0, cMainGrid.ODate).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ODate).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).Width = 100
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).CellType = DateCellType

            .ColumnHeader.Cells(0, cMainGrid.Day).Text = "Day"
            .ColumnHeader.Cells(0, cMainGrid.Day).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Day).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).Width = 70
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center


            .ColumnHeader.Cells(0, cMainGrid.MarketOpen).Text = "Market Open"
            .ColumnHeader.Cells(0, cMainGrid.MarketOpen).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.MarketOpen).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(3).Width = 90
            .Columns(3).VerticalAlignment = CellVerticalAlignment.Center

        End With
        SetGridRow(MainGrid, 0)

    End Function

    ''' <summary>
    ''' Ctrl+F opens Spread's own search dialog on the active sheet.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And (e.KeyCode = Keys.F) Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search within the active column. Typed characters build a prefix in lblSearch and
    ''' the matching row becomes active. For String columns, the DataTable is filtered with LIKE
    ''' 'prefix*' sorted ascending, and the first match's full value is then located in the grid.
    ''' Other column types are searched directly with the typed text. For example, typing "Di" on
    ''' Occasion filters "Occasion LIKE 'Di*'", takes the alphabetically first hit and moves to its
    ''' row.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim RowIndex As Integer
        Dim ColIndex As Integer
        Dim DataView() As DataRow
        Dim tmpColname = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            ' Backspace shortens the prefix and searches again. An empty prefix does nothing.
            Case Chr(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Strings.Left(lblSearch.Text, (lblSearch.Text.Length - 1))
                    If tmpTable.Columns(tmpColname).DataType.Name = "String" Then
                        ' Escaping keeps quotes and LIKE wildcards typed by the user from changing
                        ' the filter expression.
                        DataView = tmpTable.Select(tmpColname & " LIKE '" & EscapeFilterValue(lblSearch.Text) & "*' ", tmpColname & " Asc")
                        If DataView.Length > 0 Then
                            MainGrid.Search(0, DataView(0)(tmpColname), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowIndex, ColIndex)
                            MainGrid.Sheets(0).ActiveRowIndex = RowIndex
                        End If
                    Else
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowIndex, ColIndex)
                        If RowIndex <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = RowIndex
                        End If
                    End If
                End If
            ' A character that yields no match is removed again, so lblSearch always holds the
            ' longest prefix that still matched.
            Case Else
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(tmpColname).DataType.Name = "String" Then
                    DataView = tmpTable.Select(tmpColname & " LIKE '" & EscapeFilterValue(lblSearch.Text) & "*' ", tmpColname & " Asc")
                    If DataView.Length > 0 Then
                        MainGrid.Search(0, DataView(0)(tmpColname), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowIndex, ColIndex)
                        MainGrid.Sheets(0).ActiveRowIndex = RowIndex
                    Else
                        lblSearch.Text = Strings.Left(lblSearch.Text, (lblSearch.Text.Length - 1))
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowIndex, ColIndex)
                    If RowIndex <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = RowIndex
                    Else
                        lblSearch.Text = Strings.Left(lblSearch.Text, (lblSearch.Text.Length - 1))
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Makes user text literal inside a DataTable filter LIKE pattern. A quote is doubled, and [,
    ''' ], * and % are each wrapped in brackets. For example, O'Ne*l becomes O''Ne[*]l.
    ''' </summary>
    Private Function EscapeFilterValue(ByVal Text As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In Text
            Select Case ch
                Case "'"c
                    sb.Append("''")
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Clears the search prefix only when the column changes, so moving between rows keeps typing
    ''' on the same column.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link text doubles as the toggle state: "Apply Filter" turns auto-filter on for every
    ''' column, and any other text turns it off.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Shared handler for all export menu items. It builds a list of the four column captions as
    ''' rows and passes the clicked item as sender, so SetExportFlagTrue can tell which format was
    ''' chosen. The data itself comes from tmpTable.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, ExportToCSVToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToXmlToolStripMenuItem.Click, MnuExpToxlswithHD.Click

        Dim ColInd As Integer
        Dim frmToExport As New frmExport
        Dim NewExpCol As New DataColumn
        Dim NewExpRow As DataRow
        Dim ExpTable As New DataTable

        'temperary table creation start
        'first column
        NewExpCol = New DataColumn
        ' The blank-named first column is left empty for each caption row. The caption text goes
        ' in ColName.
        NewExpCol.ColumnName = " "
        ExpTable.Columns.Add(NewExpCol)

        'second column
        NewExpCol = New DataColumn
        NewExpCol.ColumnName = "ColName"
        NewExpCol.DataType = System.Type.GetType("System.String")
        NewExpCol.MaxLength = 50
        ExpTable.Columns.Add(NewExpCol)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "Occasion"
        ExpTable.Rows.Add(NewExpRow)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "Occasion Date"
        ExpTable.Rows.Add(NewExpRow)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "Day"
        ExpTable.Rows.Add(NewExpRow)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "Market Open"
        ExpTable.Rows.Add(NewExpRow)
        Call SetExportFlagTrue(sender, FormName, ExpTable, tmpTable)
        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Sets up frmExport for XML output. It builds the same caption list, marks each caption row's
    ''' first cell True, points the export grid at tmpTable and raises only XMLFlag.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim ColInd As Integer
        Dim frmToExport As New frmExport
        Dim NewExpCol As New DataColumn
        Dim NewExpRow As DataRow
        Dim ExpTable As New DataTable

        'just for appearing label in export format
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        'first column
        NewExpCol = New DataColumn
        NewExpCol.ColumnName = " "
        ExpTable.Columns.Add(NewExpCol)

        'second column
        NewExpCol = New DataColumn
        NewExpCol.ColumnName = "ColName"
        NewExpCol.DataType = System.Type.GetType("System.String")
        NewExpCol.MaxLength = 50
        ExpTable.Columns.Add(NewExpCol)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "Occasion"
        ExpTable.Rows.Add(NewExpRow)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "Occasion Date"
        ExpTable.Rows.Add(NewExpRow)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "Day"
        ExpTable.Rows.Add(NewExpRow)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "MarketOpen"
        ExpTable.Rows.Add(NewExpRow)
        'temperary table creation end
        With frmExport
            .ExpGrid.Sheets(0).DataSource = ExpTable
            ' Rows.Count here is the number of caption rows (four), so every column is selected
            ' for export.
            For ColInd = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(ColInd, 0).Value = True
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

    ''' <summary>
    ''' Same setup as the XML export, except that only ExcelWithHDFlag is raised and the label names
    ''' the Excel-with-headers format.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ColInd As Integer
        Dim frmToExport As New frmExport
        Dim NewExpCol As New DataColumn
        Dim NewExpRow As DataRow
        Dim ExpTable As New DataTable
        Dim ExpRange As FarPoint.Win.Spread.Model.CellRange
        Dim tmpExcelName As String


        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        'first column
        NewExpCol = New DataColumn
        NewExpCol.ColumnName = " "
        ExpTable.Columns.Add(NewExpCol)

        'second column
        NewExpCol = New DataColumn
        NewExpCol.ColumnName = "ColName"
        NewExpCol.DataType = System.Type.GetType("System.String")
        NewExpCol.MaxLength = 50
        ExpTable.Columns.Add(NewExpCol)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "Occasion"
        ExpTable.Rows.Add(NewExpRow)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "Occasion Date"
        ExpTable.Rows.Add(NewExpRow)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "Day"
        ExpTable.Rows.Add(NewExpRow)

        NewExpRow = ExpTable.NewRow
        NewExpRow("ColName") = "MarketOpen"
        ExpTable.Rows.Add(NewExpRow)

        'temperary table creation end
        With frmExport
            .ExpGrid.Sheets(0).DataSource = ExpTable
            For ColInd = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(ColInd, 0).Value = True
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
    ''' The button stays disabled for the whole wait. DoEvents inside the loop would otherwise let a
    ''' second click start a nested refresh.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        btnRefresh.Enabled = False
        Dim SendPacket() As Byte
        ' Me.Tag is reset to a Button as an empty marker. The loop treats an array in Tag as a
        ' newly arrived chunk and puts the marker back after taking it. SocketRcvArr is emptied so
        ' that a later empty value means no reply data arrived.
        SendPacket = GetSendArr(PacketRequestId)
        Me.Tag = New Button
        Dim RepTemp() As Byte
        SocketRcvArr = New Byte(-1) {}
        Dim iLength As Integer = NIML_MsgBridge.DispatchMsg(SendPacket, PacketRequestId, PacketReplyId, Me, False, True)
        Dim ReplyArr() As Byte
        Dim MultiRecvFlag As Boolean = False

        ' The send counts as successful only if DispatchMsg reports the whole packet length.
        ' Otherwise the wait is skipped and an error is shown.
        If iLength = SendPacket.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Exchange Calander Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim RecvFlag As Boolean = False
            ' Ends only when ExitFlag is set by the 1605 notification, by Cancel or by the form
            ' closing. DoEvents keeps those handlers and the UI running meanwhile.
            While Not ExitFlag
                If Me.Tag.GetType().IsArray Then
                    RepTemp = DirectCast(Me.Tag, Byte())
                    Debug.Print("TempArr: " & RepTemp.Length.ToString & " " & Now.Minute.ToString & ":" & Now.Second.ToString)
                    Me.Tag = New Button
                    ' The first chunk sizes ReplyArr to itself, and later chunks grow it and copy
                    ' to the end. For example, chunks of 100 and then 60 bytes give a 160-byte
                    ' array, with the second chunk copied at index 100.
                    If MultiRecvFlag = False Then
                        ReDim Preserve ReplyArr(RepTemp.GetLength(0) - 1)
                        Array.Copy(RepTemp, 0, ReplyArr, 0, RepTemp.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + RepTemp.GetLength(0) - 1)
                        Array.Copy(RepTemp, 0, ReplyArr, ReplyArr.GetLength(0) - RepTemp.GetLength(0), RepTemp.GetLength(0))
                    End If
                    MultiRecvFlag = True
                End If
                Application.DoEvents()
            End While
            ' The parsed reply comes from SocketRcvArr, which replaces whatever the loop collected
            ' in ReplyArr.
            ReplyArr = SocketRcvArr

            ' An empty SocketRcvArr is reported as processed and leaves the grid unchanged.
            ' Otherwise the grid is filled only when the reply status decodes as success.
            MultiRecvFlag = IIf(ReplyArr.Length = 0, False, True)
            NIML_MsgBridge.RemoveMsgNode(PacketReplyId)
            If (MultiRecvFlag = True) Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    Call FillGridData(ReplyArr)
                    ConfMainGrid()
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Exchange Calander Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Replaces tmpTable's rows with the records in the reply, reading the count from the header at
    ''' NoOfDt. Records are 32 bytes each starting at byte 72. After every 13th record, the position
    ''' jumps to the next packet's data at (Count / 13) * RepPacketSize + 72. For example, record 14
    ''' is read at RepPacketSize + 72, not at 72 + 13 * 32.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)

        Dim Count As Integer
        Dim OutSplit() As String
        Dim tmpAckFlag As Boolean
        Dim NewDateColumn As New DataColumn
        Dim NewRpRow As DataRow
        tmpTable.Rows.Clear()
        Dim NoOfRows As Integer
        Dim SplitSeries() As String
        Dim SplitRecord() As String
        Dim position As Integer
        Dim tmpDate As String
        Dim TmpReason As String
        Dim position1 As Integer
        Dim tmplength As Integer
        Dim TmpExRows As Integer
        Dim ExRows As Integer
        Dim tmpReplyCount As String
        Dim PacketRepCount As Integer
        Dim tmpPacketRepCount As String

        NoOfRows = GetDLRows(ReplyArr, FldReply.NoOfDt)
        position = 72

        For Count = 1 To NoOfRows

            NewRpRow = tmpTable.NewRow
            NewRpRow("Occasion") = GetZTString32(System.Text.Encoding.UTF8.GetString(ReplyArr, position + FldReplyDet.Reason, 20))
            NewRpRow("ODate") = (FilterDateStr(System.Text.Encoding.UTF8.GetString(ReplyArr, position + FldReplyDet.RDate, 11)))
            ' The Day column is derived from the parsed date rather than read from the reply,
            ' using DayOfWeek's English names.
            NewRpRow("Day") = CDate(NewRpRow("ODate")).DayOfWeek.ToString
            ' Only a trimmed "Y" in the one-byte flag counts as open. Any other value shows "No".
            NewRpRow("MarketOpen") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, position + FldReplyDet.WokingDays, 1)) = "Y", "Yes", "No")
            tmpTable.Rows.Add(NewRpRow)
            position = position + FldReplyDet.TotSize
            If Count Mod 13 = 0 Then
                ' Count is a multiple of 13 here, so the division is exact before CInt.
                position = CInt(Count / 13 * RepPacketSize + 72)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Trims the 11-byte date field to the text through the second slash plus the four characters
    ''' after it, dropping trailing bytes. For example, "ab/cd/efgh" plus one trailing byte has its
    ''' second slash at index 5 and yields the first six characters plus "efgh". With fewer than two
    ''' slashes the result is an empty string. At least four characters must follow the second
    ''' slash.
    ''' </summary>
    Private Function FilterDateStr(ByVal DateStr As String) As String
        Dim i As Integer
        Dim count As Integer
        FilterDateStr = ""
        count = 0
        For i = 0 To DateStr.Length - 1
            If DateStr.Substring(i, 1).Equals("/") Then
                count = count + 1
            End If
            If count = 2 Then
                Return DateStr.Substring(0, i + 1) + DateStr.Substring(i + 1, 4)
            End If
        Next
    End Function

#Region " UMS handlers "

    ''' <summary>
    ''' Fetch takes the packet from the route. The wait ends only for type 1605 when the four-byte
    ''' number at offset 24 equals PacketReplyId, so notifications for other requests are ignored.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim msg As String = ""
        Dim ackPkt() As Byte
        ackPkt = UMSRouteObj.Fetch
        If UMSType = 1605 And GetNumber(ackPkt, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Loads the calendar automatically once the form is visible, after Load has registered the
    ''' route and bound the table.
    ''' </summary>
    Private Sub frmQR_ExchCalendar_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        btnRefresh_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Prints the current grid selection, from its anchor to its lead cell. The header string uses
    ''' Spread print codes for font and alignment and includes the member and trader codes and the
    ''' current date and time.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            RepHeaderStr = "/fn" & Chr(34) & "Arial" & Chr(34) & "/fz" & Chr(34) & "9" & Chr(34) & "/fb1/fi0/fu0/fk0/l" & _
                           "Exchange Calendar Report For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn" & Chr(34) & _
                           "Arial" & Chr(34) & "/fz" & Chr(34) & "9" & Chr(34) & "/fb1/fi0/fu0/fk0/r" & "/p/n"
            .Header = RepHeaderStr
        End With

        '@------------------------------------------------------------------------
        '@ Send the handle to the next form and show the print options
        '@------------------------------------------------------------------------
        If (printopts.IsDisposed) = True Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)

    End Sub

    ''' <summary>
    ''' ConfMainGrid runs after a grouping change so the grid layout is set again.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Call Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the shared theme colours to the panels, labels, links, buttons and grid. It is
    ''' called from FormClosing, and it always returns True.
    ''' </summary>
    Public Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor

        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor
        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor
        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor
        cbGroupingPolicy.ForeColor = clsCustColor.cmbBox_foreColor
        cbGroupingPolicy.BackColor = clsCustColor.cmbBox_BackColor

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

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor


        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Call clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function

End Class
