' Backs the client-wise position window with export menus, keyboard search and filtering on
' MainGrid, combo box type-ahead, a client list query over the message bridge, and pairing of
' opposite positions into SpreadGrid. The export handlers build a table of heading names and pass
' it, with tmpTable, to the shared frmExport default instance, which they then show modally.
' MainGrid type-ahead keeps its typed prefix in lblSearch, and MainGrid_LeaveCell clears it when
' the column changes. Combo type-ahead keeps its text in FindStr, which is cleared on entry.
' GetClientList sends a request, loops on DoEvents collecting data from Me.Tag until Timer1_Tick
' sets ExitFlag, and passes the result to FillClientCodeList. FillSpreadGrid uses MainGrid column
' 10 as a working balance and calls GetSpreadPrice for each pair's reference price.
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Partial Public Class frmQR_ClientwisePosition_DC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Serves all six export menu items through one handler. It builds a list of fifteen headings
    ''' and copies tmpTable without its SeriesId and RemQty columns. Utility.SetExportFlagTrue then
    ''' uses the clicked sender to prepare the shared frmExport dialog, which is shown modally.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click

        Dim ExportFrm As New frmExport
        Dim dtExportCol As DataColumn = New DataColumn
        Dim dtExportRow As DataRow
        Dim ExpTable As DataTable = New DataTable
        Dim FinalTable As DataTable = New DataTable

        dtExportCol = New DataColumn

        dtExportCol.ColumnName = " " 'blank if column heading is not specified
        ExpTable.Columns.Add(dtExportCol)

        dtExportCol = New DataColumn
        dtExportCol.ColumnName = "ColName"
        dtExportCol.DataType = Type.GetType("System.String")
        dtExportCol.MaxLength = 50
        ExpTable.Columns.Add(dtExportCol)

        'create records
        dtExportRow = ExpTable.NewRow
        ' One row per heading: ColName carries the text, and the blank first column is left unset
        ' here.
        dtExportRow("ColName") = "Group Id"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "ClientCode"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Symbol"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Product Code"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Underlying Code"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Maturity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Call/Put"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Strike Price"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Buy Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Sell Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Net Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Best Price Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Best Price"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Max Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Max Quantity Price"
        ExpTable.Rows.Add(dtExportRow)

        ' Copy gives FinalTable its own structure and rows, so removing SeriesId and RemQty
        ' changes only the export and not tmpTable itself. Both columns must exist, because
        ' Columns.Remove by name throws when the name is missing.
        FinalTable = tmpTable.Copy()
        FinalTable.Columns.Remove("SeriesId")
        FinalTable.Columns.Remove("RemQty")

        Utility.SetExportFlagTrue(sender, FormName, ExpTable, FinalTable)
        ' frmExport is used through its default instance, so the settings made by
        ' SetExportFlagTrue are on the same object that ShowDialog opens.
        frmExport.ShowDialog() 'this is common form to export in different formats
    End Sub

    ''' <summary>
    ''' Prepares the shared export dialog for Excel with headers by setting its label, heading grid
    ''' and flags directly rather than through Utility. Unlike MnuMark_Click, it passes tmpTable
    ''' whole, with SeriesId and RemQty included.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim ExportFrm As New frmExport
        Dim dtExportCol As DataColumn = New DataColumn
        Dim dtExportRow As DataRow
        Dim ExpTable As DataTable = New DataTable
        Dim i As Integer

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        dtExportCol = New DataColumn

        dtExportCol.ColumnName = " " 'blank if column heading is not specified
        ExpTable.Columns.Add(dtExportCol)

        dtExportCol = New DataColumn
        dtExportCol.ColumnName = "ColName"
        dtExportCol.DataType = Type.GetType("System.String")
        dtExportCol.MaxLength = 50
        ExpTable.Columns.Add(dtExportCol)

        'create records
        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Group Id"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Client Code"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Symbol"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Product Code"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Underlying Code"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Maturity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Call/Put"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Strike Price"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Buy Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Sell Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Net Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Best Price Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Best Price"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Max Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Max Quantity Price"
        ExpTable.Rows.Add(dtExportRow)
        With frmExport
            .ExpGrid.Sheets(0).DataSource = ExpTable
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                ' Column 0 of the heading grid is ExpTable's blank-named first column, and setting
                ' it True on every row marks all fifteen headings as chosen from the start.
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = Me.FormName
            .NewExpGrid.Sheets(0).DataSource = Me.tmpTable
            ' The default instance keeps its state between showings, so all three format flags are
            ' assigned each time rather than relying on values left by an earlier export.
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            ' NewExpGrid and tmpPassTbl both receive the form's own tmpTable, not a copy.
            .tmpPassTbl = Me.tmpTable
        End With
        frmExport.ShowDialog() 'this is common form to export in different formats
    End Sub

    ''' <summary>
    ''' Same preparation as MnuExpToxlswithHD_Click, differing only in the label text and in setting
    ''' XMLFlag instead of ExcelWithHDFlag.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim ExportFrm As New frmExport
        Dim dtExportCol As DataColumn = New DataColumn
        Dim dtExportRow As DataRow
        Dim ExpTable As DataTable = New DataTable
        Dim i As Integer

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."


        dtExportCol = New DataColumn

        dtExportCol.ColumnName = " " 'blank if column heading is not specified
        ExpTable.Columns.Add(dtExportCol)

        dtExportCol = New DataColumn
        dtExportCol.ColumnName = "ColName"
        dtExportCol.DataType = Type.GetType("System.String")
        dtExportCol.MaxLength = 50
        ExpTable.Columns.Add(dtExportCol)

        'create records
        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Group Id"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Client Code"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Symbol"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Product Code"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Underlying Code"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Maturity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Call/Put"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Strike Price"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Buy Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Sell Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Net Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Best Price Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Best Price"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Max Quantity"
        ExpTable.Rows.Add(dtExportRow)

        dtExportRow = ExpTable.NewRow
        dtExportRow("ColName") = "Max Quantity Price"
        ExpTable.Rows.Add(dtExportRow)
        With frmExport
            .ExpGrid.Sheets(0).DataSource = ExpTable
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = Me.FormName
            .NewExpGrid.Sheets(0).DataSource = Me.tmpTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = Me.tmpTable
        End With
        frmExport.ShowDialog() 'this is common form to export in different formats
    End Sub

    ''' <summary>
    ''' Ctrl+F opens the spread control's own search dialog on the active sheet, starting from empty
    ''' text, alongside the type-ahead search in MainGrid_KeyPress.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control = True And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search in the active column: lblSearch holds the typed prefix, and each keystroke
    ''' moves the active row to the first match. The column name is read from tmpTable at the grid's
    ''' active column index, so the grid's columns and tmpTable's columns must be in the same order.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim RowIndex As Integer
        Dim NoOfColFound As Integer
        Dim DvRowArr() As System.Data.DataRow
        Dim ColumnName As String = tmpTable.Columns.Item(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        ' Code 8 is Backspace; every other key, control characters included, is appended to the
        ' prefix.
        Select Case Asc(e.KeyChar)
            Case 8
                ' Backspace on an empty prefix does nothing.
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(ColumnName).DataType.Name = "String" Then
                        'search from active column in the grid
                        DvRowArr = tmpTable.Select(ColumnName & " LIKE '" & EscapeLikeText(lblSearch.Text) & "*' ", ColumnName & " Asc")
                        If DvRowArr.Length > 0 Then
                            ' The grid search runs from row 0 to the row count and is limited to
                            ' the active column; the row found comes back through RowIndex.
                            MainGrid.Search(0, CStr(DvRowArr(0)(ColumnName)), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowIndex, NoOfColFound)
                            MainGrid.Sheets(0).ActiveRowIndex = RowIndex
                        End If
                    Else
                        'search from grid when Int or Double
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowIndex, NoOfColFound)
                        If RowIndex <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = RowIndex
                        End If
                    End If
                End If
            Case Else
                lblSearch.Text = CStr(lblSearch.Text) & CStr(e.KeyChar)
                'check for string column type --- for strings find the records with partial matches
                If tmpTable.Columns(ColumnName).DataType.Name = "String" Then
                    'search from active column in the grid
                    DvRowArr = tmpTable.Select(ColumnName & " LIKE '" & EscapeLikeText(lblSearch.Text) & "*' ", ColumnName & " Asc")
                    If DvRowArr.Length > 0 Then
                        MainGrid.Search(0, CStr(DvRowArr(0)(ColumnName)), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowIndex, NoOfColFound)
                        MainGrid.Sheets(0).ActiveRowIndex = RowIndex
                    Else
                        ' When no value starts with the extended prefix, the key just typed is
                        ' dropped again, so lblSearch keeps the last prefix that matched. Example:
                        ' AB matches, typing Q gives ABQ with no match, and the label returns to
                        ' AB.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowIndex, NoOfColFound)
                    If RowIndex <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = RowIndex
                    Else
                        ' Same rollback for non-text columns when the grid search finds no row.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Makes typed text literal inside a DataTable.Select LIKE pattern. The wildcard and bracket
    ''' characters are each wrapped in brackets, and a single quote is doubled so it cannot end the
    ''' quoted literal. Example: A*B' becomes A[*]B''. Callers append the trailing * after escaping,
    ''' so only that one acts as a wildcard.
    ''' </summary>
    Private Function EscapeLikeText(ByVal Value As String) As String
        Dim Result As New StringBuilder
        For Each Ch As Char In Value
            Select Case Ch
                Case "["c, "]"c, "*"c, "%"c
                    Result.Append("[").Append(Ch).Append("]")
                Case "'"c
                    Result.Append("''")
                Case Else
                    Result.Append(Ch)
            End Select
        Next
        Return Result.ToString()
    End Function

    ''' <summary>
    ''' Clears the typed prefix whenever the selection moves to another column, because a prefix
    ''' belongs to the column it was typed in. Moving between rows of the same column keeps it.
    ''' LastCol remembers the column last entered.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' Toggles automatic filtering on every column of the active sheet. The link text itself
    ''' records the state, so it must read exactly Apply Filter for filtering to be switched on.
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
    ''' Forwards a key press to FindItemHelpString; sender must be a ComboBox or the cast there
    ''' fails.
    ''' </summary>
    Private Sub FindHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        FindItemHelpString(sender, e)

    End Sub

    ''' <summary>
    ''' Type-ahead for a combo box, with the typed text kept in the FindStr field between key
    ''' presses. Printable keys extend FindStr and select the first item starting with it, and a key
    ''' that matches nothing is dropped from FindStr again. Backspace shortens FindStr and searches
    ''' again, falling back to the first item when FindStr becomes empty. Setting e.Handled stops
    ''' the combo box's own handling of these keys.
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim FindIndx As Integer
        Dim CboFind As ComboBox = CType(sender, ComboBox)

        ' Backspace belongs to none of these character classes, so at most one of the two blocks
        ' below runs for a given key.
        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then
            FindStr &= e.KeyChar
            ' FindString matches item text that begins with FindStr, ignoring case, and returns -1
            ' when no item does.
            FindIndx = CboFind.FindString(FindStr)

            If FindIndx <> -1 Then
                CboFind.SelectedIndex = FindIndx
            Else
                If Len(FindStr) > 0 Then
                    FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
                End If
            End If
            e.Handled = True
        End If

        If Asc(e.KeyChar) = 8 Then
            If Len(FindStr) > 0 Then
                FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            End If
            If FindStr.Length = 0 Then
                ' An empty FindStr selects the first item, which requires the list to hold at
                ' least one item.
                CboFind.SelectedIndex = 0
                e.Handled = True
            Else
                FindIndx = CboFind.FindString(FindStr)
                If FindIndx <> -1 Then
                    CboFind.SelectedIndex = FindIndx
                End If
                e.Handled = True
            End If
        End If
        ' Runs on every key, handled or not, so the selection length always follows the current
        ' length of FindStr.
        CboFind.SelectionLength = FindStr.Length
    End Sub

    ''' <summary>
    ''' Starts each visit to the combo box with empty type-ahead text, so letters typed during an
    ''' earlier visit do not carry over.
    ''' </summary>
    Private Sub FindHelp_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FindStr = ""
    End Sub

    ''' <summary>
    ''' Ends the reply wait in GetClientList, which loops until ExitFlag becomes True; the timer's
    ''' interval therefore bounds how long that wait lasts.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ExitFlag = True
    End Sub

    ''' <summary>
    ''' Sends a client list query for one client group, waits for the reply and hands it to
    ''' FillClientCodeList. The route for message type 1605 is registered after the two guards pass
    ''' and removed at the end.
    ''' </summary>
    Private Sub GetClientList()
        Dim RequestArr, ReplyArr, TmpArr As Byte()
        Dim ClientGrpId As Integer
        Dim sClientCd As String
        Dim sListType As String
        Dim RetVal As Integer
        Dim IsMsgReceived As Boolean

        ' Only a client code other than ALL with list type N goes on to send a query.
        If sClientCd = "ALL" Then Return
        If sListType <> "N" Then Return

        ' IndexOf is zero-based and Mid is one-based, so the +2 starts Mid just after the first p,
        ' and Val reads the leading digits. Example: in Grp12 the p is at index 2, so Mid from
        ' position 4 gives 12. Without a p, IndexOf is -1 and Mid starts at 1, reading the whole
        ' code.
        ClientGrpId = Val(Mid(sClientCd, sClientCd.IndexOf("p") + 2))

        ' Matches the 1587 later passed to DispatchMsg and RemoveMsgNode.
        CurrReq = 1587

        UMSRouteObj = New UMSRoute
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)


        RequestArr = Utility.GetSendArr(1487)

        ' Request body after Init.cSendArrOffset: bytes 0 to 3 hold the group id and bytes 4 to 10
        ' hold the member code.
        TmpArr = Utility.GetInt2ByteArr(ClientGrpId)
        Array.Copy(TmpArr, 0, RequestArr, Init.cSendArrOffset + 0, 4)

        ' The member code is padded with spaces to seven characters; a longer code is cut to its
        ' first seven bytes by the copy count below.
        If Init.MemberCd.Length < 7 Then
            TmpArr = System.Text.Encoding.UTF8.GetBytes(Init.MemberCd & Space(7 - Init.MemberCd.Length))
        Else
            TmpArr = System.Text.Encoding.UTF8.GetBytes(Init.MemberCd)
        End If
        Array.Copy(TmpArr, 0, RequestArr, Init.cSendArrOffset + 4, 7)

        ' Tag holds a Button as a marker, and the loop below treats a byte array found in Tag as
        ' received data. SocketRcvArr is emptied first, so data left from an earlier request is
        ' not read after the wait.
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}
        RetVal = Init.MITAREN_MsgBridge.DispatchMsg(RequestArr, 1487, 1587, Me, False, True)
        ' The request counts as sent only when DispatchMsg reports its full length; any other
        ' return is treated as a transmission error.
        If RetVal = RequestArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Client List Query Sent, Waiting for Reply !")
            ExitFlag = False


            IsMsgReceived = False
            ' Busy wait in which DoEvents keeps window messages and Timer1 ticks running, so
            ' ExitFlag can change and data can land in Tag. Each chunk found is appended to
            ' ReplyArr, and Tag is reset to the marker. Example: chunks of 100 and 60 bytes give a
            ' 160-byte ReplyArr with the second chunk starting at index 100.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TmpArr = CType(Me.Tag, Byte())
                    Me.Tag = New Button
                    If IsMsgReceived = False Then
                        ' On the first chunk ReplyArr is still Nothing, so it is sized to the
                        ' chunk rather than grown.
                        ReDim Preserve ReplyArr(TmpArr.GetLength(0) - 1)
                        Array.Copy(TmpArr, 0, ReplyArr, 0, TmpArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + TmpArr.GetLength(0) - 1)
                        Array.Copy(TmpArr, 0, ReplyArr, ReplyArr.GetLength(0) - TmpArr.GetLength(0), TmpArr.GetLength(0))
                    End If
                    IsMsgReceived = True
                End If
                Application.DoEvents()
            End While
            ReplyArr = Init.SocketRcvArr

            ' An empty SocketRcvArr after the wait counts as no reply.
            IsMsgReceived = CBool(IIf(ReplyArr.Length = 0, False, True))
            ' The 1587 node is removed whether or not a reply came.
            Init.MITAREN_MsgBridge.RemoveMsgNode(1587)


            If IsMsgReceived Then
                ' A reply whose status is not success, like a missing reply, still calls
                ' FillClientCodeList, but with an empty array.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success Then
                    If IsMsgReceived Then FillClientCodeList(ReplyArr)
                Else
                    ReplyArr = New Byte() {}
                    FillClientCodeList(ReplyArr)
                End If
            Else
                ReplyArr = New Byte() {}
                FillClientCodeList(ReplyArr)
            End If
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)

    End Sub

    ''' <summary>
    ''' Walks the reply's packet layout. The row count is read at offset 70, and rows start at
    ''' offset 72, twelve bytes each (8 plus 4), with 36 rows per packet. After every 36th row the
    ''' offset jumps to offset 72 of the next packet. Example: after row 36 the offset is
    ''' Init.RepPacketSize + 72, and after row 37 it is 12 more. Returns True.
    ''' </summary>
    Public Function FillClientCodeList(ByVal ReplyArr() As Byte) As Boolean
        Dim tmpTable As New DataColumn
        Dim i As Integer
        Dim RepPacketOffset As Integer
        Dim DLRows As Integer

        DLRows = Utility.GetDLRows(ReplyArr, 70)
        RepPacketOffset = 72
        For i = 1 To DLRows
            RepPacketOffset = RepPacketOffset + 8 + 4
            If i Mod 36 = 0 Then
                ' The / operator divides in floating point, but the result is whole here because i
                ' is a multiple of 36.
                RepPacketOffset = i / 36 * Init.RepPacketSize + 72
            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' Pairs MainGrid rows that share columns 0 and 1 and have net quantities (column 8) of
    ''' opposite sign, adding one SpreadGrid row per pair. Column 10 is a working balance that
    ''' starts at the absolute net quantity and shrinks as rows are paired, so one row can join
    ''' several pairs. Rows with the same key must be adjacent, because the inner scan stops at the
    ''' first row whose key differs.
    ''' </summary>
    Public Function FillSpreadGrid() As Integer
        Dim CurrRow As Integer
        Dim SecondRow As Integer
        Dim ExchgCd, UndCd As String
        Dim BuySellFlag As Integer
        Dim TradingSymbol As String
        Dim RetVal As Integer
        Dim RemainStk, TmpRemStk As Integer
        Dim SpreadBestPrice, BestPrice As Decimal


        SpreadGrid.Sheets(0).RowCount = 0

        CurrRow = 0

        With MainGrid.Sheets(0)
            For CurrRow = 0 To .RowCount - 1
                ' Resets every balance before pairing, so each call starts again from the net
                ' quantities.
                .Cells(CurrRow, 10).Value = Math.Abs(.Cells(CurrRow, 8).Value)
            Next

            If .RowCount > 0 Then
                CurrRow = 0
                ' The last row is never a first leg, because no later row exists to pair it with.
                While CurrRow < .RowCount - 1
                    ExchgCd = .Cells(CurrRow, 0).Text
                    UndCd = .Cells(CurrRow, 1).Text
                    BuySellFlag = 0
                    ' BuySellFlag has the opposite sign to this row's net quantity, so multiplying
                    ' it by a later row's net is positive only when that row faces the other way.
                    ' A net of zero gets +1, but its balance is zero and the check below skips it.
                    If .Cells(CurrRow, 8).Value > 0 Then BuySellFlag = -1 Else BuySellFlag = 1

                    If .Cells(CurrRow, 10).Value = 0 Then
                        CurrRow = CurrRow + 1
                        Continue While
                    End If
                    SecondRow = CurrRow + 1

                    While (SecondRow < .RowCount)
                        ' The scan ends at the first row with a different key, or once this row's
                        ' balance is used up. Same-key rows facing the same way, or with a zero
                        ' balance, are stepped over.
                        If .Cells(SecondRow, 0).Text = ExchgCd And .Cells(SecondRow, 1).Text = UndCd And .Cells(CurrRow, 10).Value > 0 Then
                            If .Cells(SecondRow, 10).Value > 0 And (BuySellFlag * .Cells(SecondRow, 8).Value) > 0 Then
                                ' The pair takes the smaller balance. Example: a first row with
                                ' net +50 and a later row with net -30 give balances 50 and 30, so
                                ' the pair size is 30 and 20 and 0 remain. The leftover 20 can
                                ' pair with a further opposite row that has the same key.
                                RemainStk = Math.Min(Math.Abs(.Cells(CurrRow, 10).Value), Math.Abs(.Cells(SecondRow, 10).Value))
                                .Cells(CurrRow, 10).Value -= RemainStk
                                .Cells(SecondRow, 10).Value -= RemainStk

                                SpreadGrid.Sheets(0).RowCount += 1
                                RetVal = SpreadGrid.Sheets(0).RowCount - 1
                                SpreadGrid.Sheets(0).Cells(RetVal, 0).Text = .Cells(CurrRow, 0).Text
                                SpreadGrid.Sheets(0).Cells(RetVal, 1).Text = .Cells(CurrRow, 1).Text
                                ' A long first leg is labelled Sidha, with BUY on its own series
                                ' and SELL on the other; a short first leg is Ulta, with the sides
                                ' swapped. The series id in column 9 is turned into a code for
                                ' display and copied raw into columns 13 and 14.
                                SpreadGrid.Sheets(0).Cells(RetVal, 2).Text = IIf(.Cells(CurrRow, 8).Value > 0, "Sidha", "Ulta")
                                SpreadGrid.Sheets(0).Cells(RetVal, 3).Text = IIf(.Cells(CurrRow, 8).Value > 0, "BUY ", "SELL ") + Utility.GetSeriesCode(CInt(.Cells(CurrRow, 9).Value))
                                SpreadGrid.Sheets(0).Cells(RetVal, 4).Text = IIf(.Cells(CurrRow, 8).Value > 0, "SELL ", "BUY ") + Utility.GetSeriesCode(CInt(.Cells(SecondRow, 9).Value))
                                SpreadGrid.Sheets(0).Cells(RetVal, 5).Text = CStr(RemainStk)
                                SpreadGrid.Sheets(0).Cells(RetVal, 13).Text = .Cells(CurrRow, 9).Text
                                SpreadGrid.Sheets(0).Cells(RetVal, 14).Text = .Cells(SecondRow, 9).Text

                                ' The reference price comes from GetSpreadPrice.
                                ' CalcCurrSpreadPrice then receives S or U, both series ids, the
                                ' column 1 text, the pair size and that reference price.
                                SpreadBestPrice = GetSpreadPrice(CInt(.Cells(CurrRow, 9).Value), CInt(.Cells(SecondRow, 9).Value), CBool(IIf(.Cells(CurrRow, 8).Value > 0, True, False)))

                                TmpRemStk = RemainStk

                                BestPrice = Utility.CalcCurrSpreadPrice(CStr(IIf(.Cells(CurrRow, 8).Value > 0, "S", "U")), CInt(SpreadGrid.Sheets(0).Cells(RetVal, 13).Value), CInt(SpreadGrid.Sheets(0).Cells(RetVal, 14).Value), SpreadGrid.Sheets(0).Cells(RetVal, 1).Text, TmpRemStk, SpreadBestPrice, DailyFlag)

                                ' With DailyFlag set, the quantity shown is TmpRemStk as it stands
                                ' after CalcCurrSpreadPrice, instead of the pair size.
                                If DailyFlag = True Then
                                    SpreadGrid.Sheets(0).Cells(RetVal, 5).Text = TmpRemStk
                                End If
                                SpreadGrid.Sheets(0).Cells(RetVal, 6).Text = BestPrice

                                ' Sidha rows are shown in red and Ulta rows in blue.
                                SpreadGrid.Sheets(0).Rows(RetVal).ForeColor = IIf(.Cells(CurrRow, 8).Value > 0, Color.Red, Color.Blue)

                                'For calculating best qty from grid itself for best price
                                GetAvaQty_AvaPrice((CInt(.Cells(CurrRow, 9).Value)), CInt(.Cells(SecondRow, 9).Value), RetVal, IIf(.Cells(CurrRow, 8).Value > 0, True, False))
                                GetMaxQty_MaxPrice(CInt(.Cells(CurrRow, 9).Value), CInt(.Cells(SecondRow, 9).Value), RetVal, IIf(.Cells(CurrRow, 8).Value > 0, True, False))


                            End If
                            SecondRow = SecondRow + 1
                        Else
                            Exit While
                        End If
                    End While
                    CurrRow = CurrRow + 1
                End While
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns the spread between two series as far close minus near close, divided by 100, using
    ''' the first Init.MWArr entry for each series id. Returns 0 when either id is not found.
    ''' Example: a near close of 10000 and a far close of 10250 give 250 / 100 = 2.5.
    ''' </summary>
    Public Function GetSpreadPrice(ByVal NrMonthSeriesId As Integer, ByVal FrMonthSeriesId As Integer, ByVal SidhaBadlaFlag As Boolean) As Decimal
        Dim BestPrice As Decimal
        Dim NRIndx As Integer
        Dim FRIndx As Integer
        Dim i As Integer

        NRIndx = -1
        FRIndx = -1
        BestPrice = 0

        For i = 0 To Init.MWArr.Length - 1
            If Init.MWArr(i).SeriesId = NrMonthSeriesId Then
                NRIndx = i
                Exit For
            End If
        Next
        For i = 0 To Init.MWArr.Length - 1
            If Init.MWArr(i).SeriesId = FrMonthSeriesId Then
                FRIndx = i
                Exit For
            End If
        Next
        If NRIndx = -1 Or FRIndx = -1 Then Return BestPrice
        BestPrice = Init.MWArr(FRIndx).ClosePrice - Init.MWArr(NRIndx).ClosePrice
        Return BestPrice / 100
    End Function

End Class
