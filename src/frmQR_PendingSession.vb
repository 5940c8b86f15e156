''' <summary>
''' Requests pending session start and end times over the message bridge and shows them in a
''' sortable, searchable grid that can be filtered, grouped, exported and printed. Showing the form
''' triggers btnRefresh_Click, which sends request 1219 and spins on Application.DoEvents until
''' ExitFlag is set. ExitFlag is set by reply bytes arriving in Me.Tag, by a matching UMS 1605
''' message, by Cancel or by closing. The reply is then parsed by FillGridData into tmpTable, the
''' DataTable bound to MainGrid, and ConfMainGrid reapplies headers and widths. The UMSRouteObj
''' registration made in Load is removed in FormClosing, so the two handlers form a pair.
''' </summary>
Public Class frmQR_PendingSession
    ''' <summary>
    ''' Backing store for MainGrid; FillGridData clears and refills it, and the search and export
    ''' handlers read it directly.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Index of the grid column the incremental search last ran in; MainGrid_LeaveCell compares it
    ''' with the new column to decide when to reset the search text.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    Private FormName As String = "Pending Session Timing"
    Private tmpChange As Boolean
    ''' <summary>
    ''' Shared stop signal for the receive loop in btnRefresh_Click: Cancel, FormClosing,
    ''' UMSRouteObj_UMSArrived and the loop itself all set it to True.
    ''' </summary>
    Private ExitFlag As Boolean
    ''' <summary>
    ''' Message ids passed to DispatchMsg; the reply id is also compared against bytes 24..27 of
    ''' incoming UMS messages and used to remove the bridge's message node.
    ''' </summary>
    Private PacketRequestId As Integer = 1219
    Private PacketReplyId As Integer = 1319
    ''' <summary>
    ''' Byte offsets inside one session record of the reply. Each time field is 9 bytes: StartTime
    ''' covers 4..12 and EndTime 13..21, which ends at TotSize 22.
    ''' </summary>
    Enum FldReplyDet
        SessionId = 0
        StartTime = 4
        EndTime = 13
        TotSize = 22
    End Enum
    ''' <summary>
    ''' Byte offsets in the reply header, which is 72 bytes long (TotSize). PacketRepCount is not an
    ''' offset: it is the number of session records FillGridData reads per packet before jumping to
    ''' the next packet.
    ''' </summary>
    Enum FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        SessionCount = 68
        TotSize = 72
        PacketRepCount = 18
    End Enum
    ''' <summary>
    ''' Grid column indexes; their order matches the three columns added to tmpTable in Load.
    ''' </summary>
    Enum cMainGrid
        Session = 0
        StartTime = 1
        EndTime = 2
        TotCols = 3
    End Enum

    Public WithEvents UMSRouteObj As New UMSRoute

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ExitFlag = True
        Me.Close()
    End Sub
    Private Sub frmQR_PendingSession_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing also sets ExitFlag, so a refresh wait loop still running under DoEvents ends
        ' instead of spinning on a closing form.
        getFormPosition(Me)
        ExitFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    Private Sub frmQR_PendingSession_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        setFormPosition(Me)
        Call SetColor()
        Dim tmpColumn As DataColumn = New DataColumn
        Dim rowTmp As DataRow
        ' Subscribes to UMS type 1605 so UMSRouteObj_UMSArrived can end a pending wait; the
        ' registration is undone in FormClosing.
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "Session"
        tmpColumn.DataType = System.Type.GetType("System.String")
        ' MaxLength 30 matches the Strings.Left(..., 30) cut in FillGridData, and the 9 on the
        ' time columns matches their 9-byte fields in the reply.
        tmpColumn.MaxLength = 30
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "StartTime"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 9
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "EndTime"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 9
        tmpTable.Columns.Add(tmpColumn)
        ' Binding happens before ConfMainGrid so the header text and widths it sets apply to
        ' columns that already exist.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        ConfMainGrid()
        LastCol = 0
    End Sub
    Public Function ConfMainGrid()
        ' Builds the header row and column widths. It is called again after each data fill and
        ' after grouping changes, so the headers and widths are set anew each time.
        Dim tmpInt As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim tmpDate1 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim tmpDate2 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim imTmp As New FarPoint.Win.Spread.InputMap
        imTmp = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        ' Mapping Tab and Escape to no action in the grid's input map keeps those keys from doing
        ' the grid's default navigation or edit cancel.
        imTmp.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        imTmp = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        imTmp.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        tmpInt.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        tmpDate1.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.Session).Text = "Session"
            .ColumnHeader.Cells(0, cMainGrid.Session).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Session).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Session).Width = 200
            .Columns(cMainGrid.Session).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.StartTime).Text = "Start Time"
            .ColumnHeader.Cells(0, cMainGrid.StartTime).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.StartTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StartTime).Width = 100
            .Columns(cMainGrid.StartTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.EndTime).Text = "End Time"
            .ColumnHeader.Cells(0, cMainGrid.EndTime).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.EndTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.EndTime).Width = 100
            .Columns(cMainGrid.EndTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        End With
        SetGridRow(MainGrid, 0)
    End Function
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the grid's own find dialog on the active sheet; other keys go to the
        ' incremental search in MainGrid_KeyPress.
        If (e.Control = True And e.KeyCode = Keys.F) Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        ' Incremental search keyed to the active column: typed characters collect in lblSearch.
        ' The table is queried with a LIKE prefix, and the grid is then searched for the first
        ' sorted match. Example: typing P then R in Session gives "PR", selects rows LIKE 'PR*'
        ' ordered ascending, finds that first value in the active column and makes its row active.
        ' All three tmpTable columns are String, so the plain text Search branch runs only for a
        ' non-String column.
        Dim Col As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        Dim rowResult() As DataRow
        Dim TRRow, TRCol As Integer
        Select Case e.KeyChar
            Case ChrW(Keys.Back)
                ' Backspace trims one character and re-runs the search. When the text becomes
                ' empty, LIKE '*' matches every row, so the row with the smallest value becomes
                ' active.
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(Col).DataType.Name = "String" Then
                        rowResult = tmpTable.Select(Col & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", Col & " Asc")
                        If rowResult.Length > 0 Then
                            MainGrid.Search(0, rowResult(0)(Col), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, TRRow, TRCol)
                            MainGrid.Sheets(0).ActiveRowIndex = TRRow
                        End If
                    Else
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, TRRow, TRCol)
                        If TRRow <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = TRRow
                        End If
                    End If
                End If
            Case Else
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(Col).DataType.Name = "String" Then
                    rowResult = tmpTable.Select(Col & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", Col & " Asc")
                    If rowResult.Length > 0 Then
                        MainGrid.Search(0, rowResult(0)(Col), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, TRRow, TRCol)
                        MainGrid.Sheets(0).ActiveRowIndex = TRRow
                    Else
                        ' A character that leaves no match is dropped again, so lblSearch always
                        ' holds the longest prefix that still matches something.
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, TRRow, TRCol)
                    If TRRow <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = TRRow
                    Else
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Makes user text literal inside a DataTable LIKE pattern: the wildcard and bracket characters
    ''' are wrapped in brackets and a single quote is doubled. Example: a*b' becomes a[*]b''. A
    ''' Nothing value gives an empty string, which turns the pattern into a bare '*'.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal Value As String) As String
        Dim Result As String = ""
        If Value Is Nothing Then Return Result
        For Each Ch As Char In Value
            Select Case Ch
                Case "["c, "]"c, "*"c, "%"c
                    Result &= "[" & Ch & "]"
                Case "'"c
                    Result &= "''"
                Case Else
                    Result &= Ch
            End Select
        Next
        Return Result
    End Function
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' Search text belongs to one column, so moving to a different column clears it; moving
        ' between rows of the same column keeps it.
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link's own text records the filter state: it toggles auto-filter on every column of
        ' the active sheet and flips the caption to match.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub
    ''' <summary>
    ''' One handler serves all six export menu items, and sender is passed on so SetExportFlagTrue
    ''' receives the chosen item. The table it builds lists the exportable columns: a blank-named
    ''' first column and ColName holding the three header captions used in ConfMainGrid.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExpToxlswithHD.Click, MnuMark.Click, ExportToCSVToolStripMenuItem.Click, ExportToXmlToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim i As Integer
        Dim objFrm As New frmExport
        Dim tmpColumn As DataColumn = New DataColumn
        Dim tmpTable1 As New DataTable
        Dim rowTmp As DataRow

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpTable1.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpTable1.Columns.Add(tmpColumn)

        rowTmp = tmpTable1.NewRow
        rowTmp("ColName") = "Session"
        tmpTable1.Rows.Add(rowTmp)

        rowTmp = tmpTable1.NewRow
        rowTmp("ColName") = "Start Time"
        tmpTable1.Rows.Add(rowTmp)

        rowTmp = tmpTable1.NewRow
        rowTmp("ColName") = "End Time"
        tmpTable1.Rows.Add(rowTmp)

        ' Hands the column list and the live tmpTable to the shared frmExport instance, which is
        ' then shown modally; objFrm is not what is shown.
        SetExportFlagTrue(sender, FormName, tmpTable1, tmpTable)
        frmExport.ShowDialog()
    End Sub
    Private Sub ExportToXmlToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim i As Integer
        Dim objFrm As New frmExport
        Dim tmpColumn As DataColumn = New DataColumn
        Dim tmpTable1 As New DataTable
        Dim rowTmp As DataRow
        ' Fills frmExport directly: the column list goes to ExpGrid with every row's first cell
        ' ticked, the data goes to NewExpGrid, and only XMLFlag is set True among the format
        ' flags.
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpTable1.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpTable1.Columns.Add(tmpColumn)
        rowTmp = tmpTable1.NewRow
        rowTmp("ColName") = "Session"
        tmpTable1.Rows.Add(rowTmp)
        rowTmp = tmpTable1.NewRow
        rowTmp("ColName") = "Start Time"
        tmpTable1.Rows.Add(rowTmp)
        rowTmp = tmpTable1.NewRow
        rowTmp("ColName") = "End Time"
        tmpTable1.Rows.Add(rowTmp)
        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable1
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
    Private Sub MnuExpToxlswithHD_Click(sender As Object, e As EventArgs)
        Dim i As Integer
        Dim objFrm As New frmExport
        Dim tmpColumn As DataColumn = New DataColumn
        Dim tmpTable1 As New DataTable
        Dim rowTmp As DataRow
        ' Same setup as the XML variant, but with ExcelWithHDFlag set and the other two format
        ' flags cleared.
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpTable1.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpTable1.Columns.Add(tmpColumn)
        rowTmp = tmpTable1.NewRow
        rowTmp("ColName") = "Session"
        tmpTable1.Rows.Add(rowTmp)
        rowTmp = tmpTable1.NewRow
        rowTmp("ColName") = "Start Time"
        tmpTable1.Rows.Add(rowTmp)
        rowTmp = tmpTable1.NewRow
        rowTmp("ColName") = "End Time"
        tmpTable1.Rows.Add(rowTmp)
        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable1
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
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Kept disabled for the whole request, because the DoEvents loop below would otherwise let
        ' a second click start a nested refresh.
        btnRefresh.Enabled = False
        Dim tmpSndArr() As Byte = GetSendArr(PacketRequestId)
        Dim SendResult As Integer
        ' Me.Tag doubles as a mailbox: a Button marks "nothing received", and the form itself is
        ' passed to DispatchMsg so reply bytes can be placed there as a byte array. SocketRcvArr
        ' is emptied first so an old reply cannot be parsed.
        Me.Tag = New Button
        SocketRcvArr = New Byte() {}
        Dim tmpByteArr() As Byte
        Dim tmpRcvArr() As Byte
        SendResult = MITAREN_MsgBridge.DispatchMsg(tmpSndArr, PacketRequestId, PacketReplyId, Me, False, True)
        ' DispatchMsg returns the number of bytes sent; anything other than the full request
        ' length is reported as a transmission error.
        If SendResult = tmpSndArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Stock Pending Session Time Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim PartRequest As Boolean = False
            While ExitFlag = False
                ' Each byte array found in Tag is appended to tmpRcvArr, and Tag is reset to a
                ' Button. The loop stops once the collected length is exactly 72
                ' (FldReply.TotSize, a header with no records), or when something else sets
                ' ExitFlag.
                If Me.Tag.GetType.IsArray = True Then
                    tmpByteArr = Me.Tag
                    Me.Tag = New Button
                    If PartRequest = False Then
                        ReDim Preserve tmpRcvArr(0 To tmpByteArr.GetLength(0) - 1)
                        Array.Copy(tmpByteArr, 0, tmpRcvArr, 0, tmpByteArr.GetLength(0))
                    Else
                        ReDim Preserve tmpRcvArr(0 To tmpRcvArr.GetLength(0) + tmpByteArr.GetLength(0) - 1)
                        Array.Copy(tmpByteArr, 0, tmpRcvArr, tmpRcvArr.GetLength(0) - tmpByteArr.GetLength(0), tmpByteArr.GetLength(0))
                    End If
                    PartRequest = True
                    If tmpRcvArr.GetLength(0) = FldReply.TotSize Then
                        ExitFlag = True
                    End If
                End If
                Application.DoEvents()
            End While
            ' The parsed reply is whatever SocketRcvArr holds after the loop; the bytes gathered
            ' in tmpRcvArr only decide when waiting stops. An empty SocketRcvArr is shown as a
            ' processed query with nothing to list.
            tmpRcvArr = SocketRcvArr
            PartRequest = IIf(tmpRcvArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If PartRequest = True Then
                ' Rows are loaded only when the status read from the reply header is success;
                ' ConfMainGrid then reapplies headers to the refilled grid.
                If UpdateFBStatus(lblReplyImage, lblReplyText, tmpRcvArr) = eFBStatus.eFBStatus_Success Then
                    FillGridData(tmpRcvArr)
                    ConfMainGrid()
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Stock Pending Session Time Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True
    End Sub
    ''' <summary>
    ''' Decodes the session records following the 72-byte header. The record count comes from the
    ''' SessionCount field, and each record yields one row whose session name is built from its
    ''' 4-byte id.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim rowTmp As DataRow
        Dim tmpColumn As DataColumn = New DataColumn
        Dim Cnt As Integer
        Dim DLEntries, ArrOffset, noOfRows As Integer
        Dim SessionId As Integer
        Dim tmpStartTime, tmpEndTime As String
        tmpTable.Rows.Clear()
        DLEntries = GetDLRows(ReplyArr, FldReply.SessionCount)
        ArrOffset = FldReply.TotSize
        For Cnt = 1 To DLEntries
            rowTmp = tmpTable.NewRow
            ' Example of the layout: the first record starts at 72, with its id at 72..75, start
            ' time at 76..84 and end time at 85..93.
            SessionId = GetNumber(ReplyArr, ArrOffset + FldReplyDet.SessionId, 4)
            rowTmp("Session") = Strings.Left(GetSession(SessionId), 30)

            tmpStartTime = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, _
                                                       ArrOffset + FldReplyDet.StartTime, 9))
            ' A "--" time is stored as it is; any other value is reformatted by GetNewTime.
            If tmpStartTime <> "--" Then
                tmpStartTime = GetNewTime(tmpStartTime)
            End If
            rowTmp("StartTime") = tmpStartTime

            tmpEndTime = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, _
                                                       ArrOffset + FldReplyDet.EndTime, 9))
            If tmpEndTime <> "--" Then
                tmpEndTime = GetNewTime(tmpEndTime)
            End If
            rowTmp("EndTime") = tmpEndTime
            tmpTable.Rows.Add(rowTmp)
            ' Records are 22 bytes plus 2 bytes of spacing, so the next one starts 24 bytes later:
            ' 72, 96, 120 and so on.
            ArrOffset = ArrOffset + FldReplyDet.TotSize + 2
            ' After every 18 records the offset jumps to the next packet's records. Example: at
            ' Cnt 18 it becomes 1 * RepPacketSize + 72, skipping that packet's own 72-byte header
            ' instead of continuing from 72 + 18 * 24 = 504.
            If Cnt Mod FldReply.PacketRepCount = 0 Then
                ArrOffset = ((Cnt / FldReply.PacketRepCount) * RepPacketSize) + FldReply.TotSize
            End If
        Next
    End Sub
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim tmpByteArr() As Byte
        Dim tmpCode As String = ""
        tmpByteArr = UMSRouteObj.Fetch
        ' Only a type 1605 message whose 4 bytes at offset 24 equal the reply id 1319 ends the
        ' wait; other messages are fetched and ignored.
        If UMSType = 1605 And GetNumber(tmpByteArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub
    Private Sub frmQR_PendingSession_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Runs the query once as soon as the form is first displayed, so the grid opens already
        ' filled.
        btnRefresh_Click(sender, e)
    End Sub

    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles BtnPrint.Click
        With pi
            ' The print range is the current selection, from its anchor cell to its lead cell.
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            ' The page header combines formatting codes with the report title, the member and
            ' trader codes and the current date and time.
            RepHeaderStr = "/fn" + Chr(34) + "Arial" + Chr(34) + "/fz" + Chr(34) + "9" + Chr(34) + "/fb1/fi0/fu0/fk0/l" + "Pending Session Report For " + "( " + MemberCd + " - " + TraderCd + " ) " + "To " + Format(Now, "dd-MM-yyyy") + ", " + CType(TimeOfDay, String) + _
                      "/fn" + Chr(34) + "Arial" + Chr(34) + "/fz" + Chr(34) + "9" + Chr(34) + "/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With
        ' printopts is recreated if a previous print dialog was disposed, and this form is passed
        ' in as the one to print.
        If printopts.IsDisposed Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub
    Private Sub llGrouping_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' Grouping changes the grid's layout, so ConfMainGrid runs afterwards to restore the
        ' header text and column widths.
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub
    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub
    ''' <summary>
    ''' Applies the shared clsCustColor theme to the panels, labels, links, buttons and grid skin.
    ''' It is called once from Load before the grid is bound, and always returns True.
    ''' </summary>
    Public Function SetColor() As Boolean
        'SET COLOR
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
