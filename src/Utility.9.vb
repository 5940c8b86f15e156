Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Module Utility

    ''' <summary>
    ''' Builds a 300-byte request header. Every byte starts as a space, and the fields below
    ''' overwrite fixed offsets, so any byte not written stays a space.
    ''' </summary>
    Public Function GetSendArr_New(Optional ByVal MsgType As Integer = 0) As Byte()

        Dim TmpArr(299) As Byte
        Dim tmp As Integer
        For tmp = 0 To 299
            TmpArr(tmp) = Asc(" ")
        Next tmp

        ' The message type fills bytes 0–3. Only the first four bytes returned by GetInt2ByteArr
        ' are copied.
        Dim bytMsgTyp() As Byte = GetInt2ByteArr(MsgType)
        System.Array.Copy(bytMsgTyp, 0, TmpArr, 0, 4)
        ' The tag counts milliseconds since midnight. For example, 10:15:30.250 gives (36000 + 900
        ' + 30) * 1000 + 250 = 36930250. It is kept in both cMsgTag and gOrdMsgTag, so later code
        ' can match a reply to the most recent request.
        cMsgTag = (Now.Hour * 3600 + Now.Minute * 60 + Now.Second) * 1000 + Now.Millisecond
        gOrdMsgTag = cMsgTag
        Dim bytMsgTag() As Byte = GetInt2ByteArr(cMsgTag)
        System.Array.Copy(bytMsgTag, 0, TmpArr, 4, 4)


        ' Codes go at offsets 8, 18 and 28, which leaves ten bytes for each before the next field
        ' starts. The copy length is the string's character count, which equals the encoded byte
        ' count only when every character encodes to one UTF-8 byte.
        Dim bytClrMemberCd() As Byte = System.Text.Encoding.UTF8.GetBytes(Init.ClrMemberCd)
        System.Array.Copy(bytClrMemberCd, 0, TmpArr, 8, Init.ClrMemberCd.Length)

        Dim bytMemberCd() As Byte = System.Text.Encoding.UTF8.GetBytes(Init.MemberCd)
        System.Array.Copy(bytMemberCd, 0, TmpArr, 18, Init.MemberCd.Length)

        Dim bytTraderCd() As Byte = System.Text.Encoding.UTF8.GetBytes(Init.TraderCd)
        System.Array.Copy(bytTraderCd, 0, TmpArr, 28, Init.TraderCd.Length)

        ' Bytes 38–57 are written as twenty explicit spaces, on top of the spaces from the initial
        ' fill.
        Dim TestStr20 As String = Space(20)
        Dim bytTestStr20() As Byte = System.Text.Encoding.UTF8.GetBytes(TestStr20)
        System.Array.Copy(bytTestStr20, 0, TmpArr, 38, 20)

        ' Bytes 58 and 63 carry single-letter flags. Bytes 59–62 keep the space fill.
        TmpArr(58) = Asc("T")
        TmpArr(63) = Asc("N")

        GetSendArr_New = TmpArr
        Exit Function
    End Function
    ''' <summary>
    ''' Builds the older 300-byte header layout. Unlike GetSendArr_New, it adds a serial number and
    ''' a group id and places the member codes at different offsets.
    ''' </summary>
    Public Function GetSendArr(Optional ByVal MsgType As Integer = 0) As Byte()

        Dim TmpArr(299) As Byte
        Dim tmp As Integer
        ' The fill starts at 1, so byte 0 keeps its zero value until the message type copy below
        ' overwrites bytes 0–3.
        For tmp = 1 To 299
            TmpArr(tmp) = Asc(" ")
        Next tmp

        Dim bytMsgTyp() As Byte = GetInt2ByteArr(MsgType)
        System.Array.Copy(bytMsgTyp, 0, TmpArr, 0, 4)
        cMsgTag = (Now.Hour * 3600 + Now.Minute * 60 + Now.Second) * 1000 + Now.Millisecond
        gOrdMsgTag = cMsgTag
        Dim bytMsgTag() As Byte = GetInt2ByteArr(cMsgTag)
        System.Array.Copy(bytMsgTag, 0, TmpArr, 4, 4)
        ' The current cSrNo goes into bytes 8–11 and is then incremented. Each call therefore
        ' consumes one serial number, even if the array is never sent.
        Dim bytSrNo() As Byte = GetInt2ByteArr(cSrNo)
        System.Array.Copy(bytSrNo, 0, TmpArr, 8, 4)
        cSrNo = cSrNo + 1
        Dim bytGrpId() As Byte = GetInt2ByteArr(GroupId)
        System.Array.Copy(bytGrpId, 0, TmpArr, 12, 4)
        ' The codes sit at offsets 16, 23 and 30, giving seven bytes each before the next field.
        Dim bytClrMemberCd() As Byte = System.Text.Encoding.UTF8.GetBytes(Init.ClrMemberCd)
        System.Array.Copy(bytClrMemberCd, 0, TmpArr, 16, Init.ClrMemberCd.Length)

        Dim bytMemberCd() As Byte = System.Text.Encoding.UTF8.GetBytes(Init.MemberCd)
        System.Array.Copy(bytMemberCd, 0, TmpArr, 23, Init.MemberCd.Length)

        Dim bytTraderCd() As Byte = System.Text.Encoding.UTF8.GetBytes(Init.TraderCd)
        System.Array.Copy(bytTraderCd, 0, TmpArr, 30, Init.TraderCd.Length)

        GetSendArr = TmpArr
        Exit Function
    End Function
    ''' <summary>
    ''' Encodes up to eight characters into an eight-byte result, one output byte per input
    ''' position. A NUL character becomes a space. Any other character goes through a bit reorder,
    ''' then adds its zero-based position, then XORs with arrKey, then is offset by 33.
    ''' </summary>
    Public Function PWDEnc(ByVal tmpStr1 As Byte()) As Byte()
        Dim strAns(7) As Byte

        Dim tmpChr As Char
        Dim tmpNo As Byte
        Dim arrEn() As Byte
        Dim TmpNum As Integer
        Dim arrKey() As Byte
        Dim Ansnum As Integer, j As Integer, i As Integer
        Dim StrFuncName As String = "Function : PWDEnc" & vbNewLine
        Dim InStr As String
        InStr = System.Text.Encoding.UTF8.GetString(tmpStr1)
        ' Key bits for the XOR step (set to the exchange's key)
        arrKey = {0, 0, 0, 0, 0, 0, 0, 0}
        For i = 1 To InStr.Length
            tmpChr = Mid(InStr, i, 1)
            tmpNo = Asc(tmpChr)
            If tmpNo = 0 Then
                strAns(i - 1) = Asc(" ")
            Else

                ' arrEn(j) holds bit j of the character, so index 0 is the least significant bit.
                ReDim arrEn(7)

                ' Get Binary Tmpnum of current char Eg. if tmpchr = 'A' tmpNo = 65 (Binary 01000001)
                For j = 7 To 0 Step -1
                    arrEn(j) = IIf((tmpNo And 2 ^ j) > 0, 1, 0)
                Next j
                ' Shift the bits by one position
                For j = 6 To 0 Step -1
                    ' After the shift, arrEn(k) holds original bit k-1, and bit 7 is dropped.
                    arrEn(j + 1) = arrEn(j)
                Next j
                arrEn(0) = 0

                Ansnum = 0
                TmpNum = 0
                ' Rebuilding with arrEn(0) weighted 128 and arrEn(7) weighted 1 means original bit
                ' m ends up with weight 2^(6-m). This reverses the low seven bits. Worked
                ' examples: 'A' (65, bits 0 and 6) gives 64 + 1 = 65, and 'B' (66, bits 1 and 6)
                ' gives 32 + 1 = 33.
                For j = 7 To 0 Step -1
                    Ansnum = Ansnum + arrEn(TmpNum) * (2 ^ (j))
                    TmpNum = TmpNum + 1
                Next j

                ' The zero-based position is added, so the same character encodes differently at
                ' each index. For example, 'B' in the third position becomes 33 + 2 = 35.
                Ansnum = Ansnum + ((i) - 1)

                TmpNum = 0
                ReDim arrEn(7)
                ' Get Binary Value of char
                For j = 7 To 0 Step -1
                    arrEn(TmpNum) = IIf((Ansnum And 2 ^ j) > 0, 1, 0)
                    TmpNum = TmpNum + 1
                Next j
                ' Do XOR with the key array
                For j = 0 To 7
                    arrEn(j) = arrEn(j) Xor arrKey(j)
                Next j
                ' Again Get Tmpnum fromBinary
                Ansnum = 0
                TmpNum = 0
                For j = 7 To 0 Step -1
                    Ansnum = Ansnum + arrEn(TmpNum) * (2 ^ (j))
                    TmpNum = TmpNum + 1
                Next j
                ' Assign final char to strAns
                If (Ansnum + 33) > 255 Then
                    strAns(i - 1) = ((Ansnum + 33) And 255) + 128
                Else
                    strAns(i - 1) = Ansnum + 33
                End If

            End If
        Next i
        PWDEnc = strAns
    End Function
    ''' <summary>
    ''' Treats the buffer as consecutive packets of Init.RepPacketSize bytes and sums the two-byte
    ''' count found at offset CountPos in each packet.
    ''' </summary>
    Public Function GetDLRows(ByRef ByteArr() As Byte, ByVal CountPos As Integer) As Integer
        Dim TotNoOfLoops As Integer
        GetDLRows = 0
        Dim tmploop As Integer
        ' Under Option Strict Off, "/" is floating division and the Integer assignment rounds to
        ' the nearest value. A length that is an exact multiple gives the exact packet count; for
        ' example, 500 / 100 gives 5.
        TotNoOfLoops = ByteArr.Length / Init.RepPacketSize
        For tmploop = 1 To TotNoOfLoops
            GetDLRows = GetDLRows + GetNumber(ByteArr, (tmploop - 1) * Init.RepPacketSize + CountPos, 2)
        Next tmploop
    End Function
    ''' <summary>
    ''' XORs the first Init.ReqPacketSize bytes with Init.TheKey in place. The caller's array is
    ''' modified even though it is passed ByVal. XOR with the same key is its own inverse, so the
    ''' same call both encodes and decodes. The array must hold at least ReqPacketSize bytes.
    ''' </summary>
    Public Sub DecryptSendArr(ByVal ByteArr() As Byte)
        Dim cnt As Integer
        For cnt = 0 To Init.ReqPacketSize - 1
            ByteArr(cnt) = ByteArr(cnt) Xor Init.TheKey
        Next cnt
    End Sub
    ''' <summary>
    ''' Walks the five depth levels for the series and returns the price at which the cumulative
    ''' quantity first reaches Qty. "B" reads the buy side; any other value reads the sell side.
    ''' Levels with a zero price are skipped without stopping the walk. If Qty is never reached, the
    ''' result is the last non-zero price seen, and it is -1 when every level is zero. For example,
    ''' buy levels of 100/99/98 with quantities 5/10/20 and Qty 12 give 5, then 15 ≥ 12, so the
    ''' result is 99.
    ''' </summary>
    Public Function GetBestPrice(ByVal SeriesId As Integer, ByVal tType As String, ByVal Qty As Integer) As Integer
        Dim i As Integer
        Dim MWArrIdx As Integer
        GetBestPrice = -1
        Dim TotTrdQty As Integer = 0
        MWArrIdx = GetMWArrIdx(SeriesId)
        For i = 0 To 4
            If tType = "B" Then
                If (MWArr(MWArrIdx).BBOArr(i).BuyPrice <> 0) Then
                    GetBestPrice = MWArr(MWArrIdx).BBOArr(i).BuyPrice
                    TotTrdQty = TotTrdQty + MWArr(MWArrIdx).BBOArr(i).BuyQty
                    If TotTrdQty >= Qty Then
                        Exit For
                    End If
                End If
            Else
                If (MWArr(MWArrIdx).BBOArr(i).SellPrice <> 0) Then
                    GetBestPrice = MWArr(MWArrIdx).BBOArr(i).SellPrice
                    TotTrdQty = TotTrdQty + MWArr(MWArrIdx).BBOArr(i).SellQty
                    If TotTrdQty >= Qty Then
                        Exit For
                    End If
                End If
            End If
        Next
        Exit Function
    End Function
    ''' <summary>
    ''' Column widths are fitted first, then the skins are copied from the exchange-calendar form's
    ''' grid onto this grid. The light grey alternate-row, gray-area and group-bar colours are
    ''' applied afterwards, so they override the copied skin.
    ''' </summary>
    Public Sub SetGridSkin(ByVal MainGrid As FpSpread)

        SetAutoFitColumnWidth(MainGrid)

        Dim ColorObj As New Color
        Dim GroupObj As New GroupInfo
        ' The alpha of 240 makes this grey slightly translucent.
        ColorObj = Color.FromArgb(240, 240, 240, 240)

        Dim SS1 As SpreadSkin = frmQR_ExchCalendar.MainGrid.Skin
        Dim SS2 As SheetSkin = frmQR_ExchCalendar.MainGrid_Sheet1.ActiveSkin
        SS2.Apply(MainGrid.Sheets(0))
        SS1.Apply(MainGrid)

        GroupObj.BackColor = ColorObj
        GroupObj.IndentColor = ColorObj

        MainGrid.AllowColumnMove = True
        With MainGrid.Sheets(0)
            .RowHeaderVisible = False
            .OperationMode = OperationMode.RowMode
            .AlternatingRows(1).BackColor = ColorObj
            .GrayAreaBackColor = ColorObj
            .GroupBarInfo.BackColor = ColorObj
            .GroupInfos.Add(GroupObj)
        End With
    End Sub
    ''' <summary>
    ''' Clears all six format flags, so that SetExportFlagTrue leaves at most one flag set.
    ''' </summary>
    Public Sub SetExportFlagFalse()
        With frmExport
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = False
            .CSVFlag = False
            .PDFFlag = False
            .HTMLFlag = False
        End With
    End Sub
    ''' <summary>
    ''' Binds the export and preview grids, ticks column 0 of every export row so that all columns
    ''' start selected, and then picks the format from the sender's Name. The Name is late-bound
    ''' under Option Strict Off. If the Name matches none of the listed menu items, every flag stays
    ''' False and lblExpDet is left unchanged.
    ''' </summary>
    Public Sub SetExportFlagTrue(ByVal sender As Object, FormName As String, tmpExpTbl As DataTable, tmpTable As DataTable)
        SetExportFlagFalse()
        Dim i As Integer
        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpExpTbl
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .tmpPassTbl = tmpTable
        End With
        If sender.Name = "ExportToCSVToolStripMenuItem" Or sender.Name = "ExportToCSVToolStripMenuItem1" Then
            frmExport.CSVFlag = True
            frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in CSV Format"
        ElseIf sender.Name = "ExportToPDFToolStripMenuItem" Or sender.Name = "ExportToPDFToolStripMenuItem1" Then
            frmExport.PDFFlag = True
            frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in PDF Format"
        ElseIf sender.Name = "ExportToHTMLToolStripMenuItem" Or sender.Name = "ExportToHTMLToolStripMenuItem1" Then
            frmExport.HTMLFlag = True
            frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in HTML Format"
        ElseIf sender.Name = "ExportToXmlToolStripMenuItem" Or sender.Name = "ExportToXmlToolStripMenuItem1" Then
            frmExport.XMLFlag = True
            frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format"
        ElseIf sender.Name = "MnuExpToxlswithHD" Or sender.Name = "ExportToMSExcelWithHeadersToolStripMenuItem" Or sender.Name = "EMnuExpToxlswithHD" Then
            frmExport.ExcelWithHDFlag = True
            frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format"
        ElseIf sender.Name = "MnuMark" Or sender.Name = "ExportToMSExcelToolStripMenuItem" Then
            frmExport.ExcelFlag = True
            frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel Format"
        End If
    End Sub
    ''' <summary>
    ''' Toggles grouping, using the link label's own text as the current state.
    ''' </summary>
    Public Sub SetGrouping(llGrouping As System.Windows.Forms.LinkLabel, MainGrid As FpSpread, lblGroupingPolicy As System.Windows.Forms.Label, cbGroupingPolicy As System.Windows.Forms.ComboBox)
        Dim sheet As SheetView = MainGrid.Sheets(0)
        If llGrouping.Text = "Apply Grouping" Then
            llGrouping.Text = "Remove Grouping"
            sheet.AllowGroup = True
            sheet.GroupBarInfo.Visible = True
            sheet.GroupBarVisible = True
            lblGroupingPolicy.Visible = True
            cbGroupingPolicy.Visible = True
            sheet.GroupMaximumLevel = MainGrid.Sheets(0).ColumnCount
        Else
            llGrouping.Text = "Apply Grouping"
            sheet.AllowGroup = False
            sheet.GroupBarVisible = False
            sheet.GroupBarInfo.Visible = False
            lblGroupingPolicy.Visible = False
            cbGroupingPolicy.Visible = False
            ' Removing grouping unwraps the GroupDataModel back to its underlying model. If the
            ' data model is not a GroupDataModel, the cast throws, the error is ignored, and the
            ' model is left as it was.
            Try
                MainGrid.Sheets(0).Models.Data = DirectCast(MainGrid.Sheets(0).Models.Data, FarPoint.Win.Spread.Model.GroupDataModel).TargetModel
            Catch ex As Exception
            End Try
        End If
        ' Both branches reset the policy combo to its second item and scroll the first cell into
        ' view at the centre.
        cbGroupingPolicy.SelectedIndex = 1
        sheet.SetActiveCell(0, 0)
        MainGrid.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Center, FarPoint.Win.Spread.HorizontalPosition.Center)
        sheet = Nothing
    End Sub
    ''' <summary>
    ''' Maps the combo text to a grouping policy. Any other text leaves the current policy
    ''' unchanged.
    ''' </summary>
    Public Sub ApplyGroupingPolicy(ByVal MainGrid As FpSpread, ByVal cbGroupingPolicy As System.Windows.Forms.ComboBox)
        Dim strSelGroupPolicy As String = cbGroupingPolicy.SelectedItem.ToString.Trim
        If strSelGroupPolicy = "Collapse All" Then
            MainGrid.Sheets(0).GroupingPolicy = FarPoint.Win.Spread.Model.GroupingPolicy.Collapse
        ElseIf strSelGroupPolicy = "Expand All" Then
            MainGrid.Sheets(0).GroupingPolicy = FarPoint.Win.Spread.Model.GroupingPolicy.Expand
        ElseIf strSelGroupPolicy = "Expand Parents" Then
            MainGrid.Sheets(0).GroupingPolicy = FarPoint.Win.Spread.Model.GroupingPolicy.ExpandParents
        End If
    End Sub
    ''' <summary>
    ''' With word wrap off, each column's preferred width measures its header on a single line. Ten
    ''' extra pixels of padding are then added to each column.
    ''' </summary>
    Public Sub SetAutoFitColumnWidth(ByVal MainGrid As FpSpread)
        Dim gcell As GeneralCellType = New GeneralCellType()
        gcell.WordWrap = False
        MainGrid.Sheets(0).ColumnHeader.DefaultStyle.CellType = gcell
        For Each col As FarPoint.Win.Spread.Column In MainGrid.Sheets(0).Columns
            col.Width = col.GetPreferredWidth() + 10
        Next
    End Sub
    ''' <summary>
    ''' Styles the market-watch grid from the module's mw* settings. The sheet skin is applied last,
    ''' after the sheet-level settings.
    ''' </summary>
    Public Sub SetMarketWatchGridSkin(ByVal MainGrid As FpSpread)
        Dim sSkin As SheetSkin

        With MainGrid 'Market watch grid design
            ' General settings
            .BorderStyle = BorderStyle.FixedSingle
            .Font = mwDefaultFont
            .SelectionBlockOptions = 10
            .RetainSelectionBlock = True
            .SelectionRenderer = New SelectionRenderer
            .FocusRenderer = New DefaultFocusIndicatorRenderer(1)
            With .ActiveSheet
                .GrayAreaBackColor = Color.Black
                .RowHeaderVisible = False 	' Removes Excel-like row headers
                .RowHeaderColumnCount = 0
                .SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
                .SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
                .OperationMode = OperationMode.SingleSelect
                .SelectionStyle = SelectionStyles.SelectionRenderer
                .FrozenColumnCount = mwFrozenColumnCount
                .ZoomFactor = mwZoomFactor
                .AlternatingRows(0).ForeColor = mwNormalOddFG
                .AlternatingRows(1).ForeColor = mwNormalEvenFG
            End With
        End With
        sSkin = New SheetSkin(mwSource, Color.Black, Color.Black, Color.WhiteSmoke, Color.FromArgb(64, 64, 64), GridLines.Horizontal, mwHeaderRowBG, mwHeaderRowFG, mwSelectedRBG, mwSelectedRFG, mwNormalOddBG, mwNormalEvenBG, False, True, True, True, False)
        sSkin.Apply(MainGrid)
    End Sub
    Partial Class MWClass
        ''' <summary>
        ''' Every field is a String initialised to an empty string, so settings and market values
        ''' that are never assigned read as "" rather than Nothing.
        ''' </summary>
        Public Name As String = ""
        Public FROZENCOLS As String = ""
        Public ZOOMLEVEL As String = ""
        Public HEAD_ROW_FG_BG As String = ""
        Public NOR_ROW_FG_BG_ODD As String = ""
        Public NOR_ROW_FG_BG_EVEN As String = ""
        Public SEL_ROW_FG_BG As String = ""
        Public FONT As String = ""
        Public IS_DEFAULT As String = ""
        Public BLANK_LINE_PRODUCT As String = ""
        Public SEL_SERIES As String = ""
        Public SEL_COLUMNS As String = ""
        Public ContractType As String = ""
        Public ContractCode As String = ""
        Public ContractId As String = ""
        Public ProductCode As String = ""
        Public BuySpread As String = ""
        Public BuyPrice As String = ""
        Public BuyQty As String = ""
        Public SellSpread As String = ""
        Public SellPrice As String = ""
        Public SellQty As String = ""
        Public LastTrdPrice As String = ""
        Public ClosePrice As String = ""
        Public DeviationPerc As String = ""
        Public HighPrice As String = ""
        Public LowPrice As String = ""
        Public CostOfCarry As String = ""
        Public MarketLot As String = ""
        Public ProductType As String = ""
        Public Maturity As String = ""
        Public UnderlyingCode As String = ""
        Public UnderlyingValue As String = ""
        Public ContractName As String = ""
        Public PrevOpenInt As String = ""
        Public OpenInt As String = ""
        Public ChangeInOpenInt As String = ""
        Public PQF As String = ""
        Public TradingUnit As String = ""
        Public Multiplier As String = ""
        Public VolTraded As String = ""
        Public ValTraded As String = ""
        Public AvgTrdPrice As String = ""
        Public SortStr1 As String = ""
        Public SortStr2 As String = ""
        Public SortStr3 As String = ""
        Public SortStr4 As String = ""
        Public AlertSetFlag As String = ""
    End Class

End Module
