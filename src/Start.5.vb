' Prints a one-trade slip from a fixed-layout reply buffer, routes incoming broadcast messages
' into the market watch arrays and alert checks, and opens the market watch windows. PrintTrade
' builds the whole slip text in OutStr, with SetHeader supplying the captions, and then calls
' Print. Print raises pdoc_PrintPage once per page. The pages share OutStr and the intCurrentChar
' cursor, which moves forward by the characters fitted on each page and returns to 0 after the
' last one. The broadcast handler acts only while Init.DownloadFlag is set, and it appends every
' body except type 1704 to PostBCastFetchArr after its own updates. The menu handlers style a
' market watch window from a named saved setting before showing it as a child of this MDI form.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win

Partial Public Class Start
    Inherits System.Windows.Forms.Form


#Region "PrintDoc"

    ''' <summary>
    ''' Draws one page of OutStr in 7-point Courier New inside fixed margins, starting at
    ''' intCurrentChar. It then sets HasMorePages from whether any text remains, so printing keeps
    ''' calling it until the cursor passes the end. When Pdoc is Nothing it draws nothing.
    ''' </summary>
    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Using printFont As New Font("Courier New", 7)
        Try
            'Sets the value of charactersOnPage to the number of characters  
            'of stringToPrint that will fit within the bounds of the page. 
            Dim charactersOnPage As Integer = 0
            Dim linesPerPage As Integer = 0
            Dim layoutheight As Int32
            Dim layoutwidth As Int32
            ' The margins are in the same units as the paper size, hundredths of an inch. The
            ' bottom margin of 50 leaves more room at the foot of the page than the 10-unit top
            ' and sides.
            Dim leftmargin = 10
            Dim topmargin = 10
            Dim bottommargin As Integer = 50
            Dim rightmargin As Integer = 10


            If Not Pdoc Is Nothing Then
                ' These are Static so that the size read on the first page survives to later
                ' pages. Each page overwrites DefaultPageSettings.PaperSize with the smaller
                ' layout size, so reading it again would shrink the layout once more on every
                ' page.
                Static paperHeight As Int32
                Static paperWidth As Int32
                ' intCurrentChar is 0 at the start of a job, because it is reset after the last
                ' page, so the real paper size is captured once per job.
                If intCurrentChar = 0 Then
                    paperHeight = Pdoc.DefaultPageSettings.PaperSize.Height
                    paperWidth = Pdoc.DefaultPageSettings.PaperSize.Width
                End If
                ' Example: an 850 by 1100 sheet gives a layout 840 wide, since only the right
                ' margin is taken off the width, and 1040 high. In landscape the swap below makes
                ' it 1040 wide and 840 high.
                layoutheight = paperHeight - topmargin - bottommargin
                layoutwidth = paperWidth - rightmargin

                ' In landscape the width and height are exchanged, and this exchanged size is what
                ' gets written back as the paper size.
                If Pdoc.DefaultPageSettings.Landscape = True Then
                    'Swap Them
                    Dim temp As Int32
                    temp = layoutheight
                    layoutheight = layoutwidth
                    layoutwidth = temp
                Else
                    'Don't swap them
                End If

                'Set them back
                Pdoc.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", layoutwidth, layoutheight)
                linesPerPage = layoutheight / printFont.Height


                'The area of the page that the text is printed in
                Dim aLayoutRectangle As New System.Drawing.RectangleF(leftmargin, topmargin, layoutwidth, layoutheight)
                'Creates a StringFormat object that represents the formatting information, which is initially the default  
                'The LineLimit bit will cause MeasureString to ignore lines that cannot be displayed 
                Dim aFormat As New System.Drawing.StringFormat(System.Drawing.StringFormatFlags.LineLimit)
                ' MeasureString fills this with the number of characters of the remaining text
                ' that fit in the layout box. That count is what moves the cursor below.
                Dim charsFitted As Integer
                Dim linesFilled As Integer
                'Retrieves the number of characters that fit within the page for the given settings. 
                'Only intCurrentChar changes between pages, and will cause MeasureString to return different values. 
                e.Graphics.MeasureString(OutStr.Substring(intCurrentChar), printFont, New System.Drawing.SizeF(layoutwidth, layoutheight), aFormat, charsFitted, linesFilled)
                'Actually prints the page of text, from the first character (The one not printed to the previous page) 
                'Through the last character that fits on the current page. If all the text fits on a page, this is redundant, but It's done on every page because it  
                'Causes the next page to begin from the point following the last character on this page. 
                e.Graphics.DrawString(OutStr.Substring(intCurrentChar), printFont, Brushes.DarkGreen, aLayoutRectangle, aFormat)
                'Advances the value of intCurrentChar to the next page to the next point after the last character printed, so printing will not repeat text. 
                intCurrentChar += charsFitted
                'If there are characters remaining (there are more than can fit on the page) Then Set HasMorePages to True (causes PrintPage to be called again) 
                If intCurrentChar < OutStr.Length Then
                    ' Example: with 5000 characters and 3000 fitting on a page, the first page
                    ' leaves the cursor at 3000 and asks for another page. The second page prints
                    ' the last 2000, and the cursor returns to 0.
                    e.HasMorePages = True
                Else
                    'Otherwise, set HasMorePages to False (back to default) So PrintPage wont be called again, 
                    e.HasMorePages = False
                    'And Set intCurrentChar = 0 So we can print again. 
                    intCurrentChar = 0
                End If
            End If
        Catch
            ' Any exception while measuring or drawing a page ends in this message box, and the
            ' remaining steps for that page are skipped.
            MessageBox.Show("An error occurred while trying to load the document for Print " & "Make sure you currently have access to a printer. A printer must be connected And accessible for Print Preview to work.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the caption block that sits under the slip title. It holds a 90-dash rule centred to
    ''' RpLenght, a blank line, the two side titles, one line of eleven column captions, and a
    ''' closing rule. It reads RpLenght, so PrintTrade must set that value first.
    ''' </summary>
    Function SetHeader() As String
        SetHeader = Utility.PadC(StrDup(90, "-"), RpLenght) & vbNewLine & vbNewLine


        ' "BOUGHT FROM" is padded to 80 and "SOLD TO" to 40, which together match the 120 that
        ' PrintTrade sets in RpLenght.
        SetHeader = SetHeader & Utility.PadR("BOUGHT FROM", 80) & Utility.PadR("SOLD TO", 40) & vbNewLine
        ' The caption widths add up to 130: the left five columns take 60 and the right six take
        ' 70. The data rows built in PrintTrade use the same widths at the same positions.
        SetHeader = SetHeader & Utility.PadR("QTY", 10)
        SetHeader = SetHeader & Utility.PadL("Price", 10)
        SetHeader = SetHeader & Utility.PadR("Client", 10)
        SetHeader = SetHeader & Utility.PadR("OrdId", 20)
        SetHeader = SetHeader & Utility.PadR("SeriesCode", 10)
        SetHeader = SetHeader & Utility.PadL("Qty", 10)
        SetHeader = SetHeader & Utility.PadR("Price", 10)
        SetHeader = SetHeader & Utility.PadR("Client", 10)
        SetHeader = SetHeader & Utility.PadR("OrdId", 20)
        SetHeader = SetHeader & Utility.PadR("Traid Id ", 10)
        SetHeader = SetHeader & Utility.PadR("Time", 10) & vbNewLine

        ' This closing rule is exactly RpLenght dashes long, while the top rule is 90 dashes
        ' centred within that width.
        SetHeader = SetHeader & StrDup(RpLenght, "-")
    End Function

    ''' <summary>
    ''' Formats one trade reply as a slip and sends it to the printer. The whole text is built in
    ''' OutStr before Print is called, because Print raises pdoc_PrintPage while it runs and each
    ''' page reads OutStr from intCurrentChar. ReplyArr must hold at least 79 bytes, since fields
    ''' are read at fixed offsets up to byte 78. The function always returns Nothing.
    ''' </summary>
    Function PrintTrade(ByVal ReplyArr As Byte())
        ' This is set before SetHeader runs, because the title centring and both header rules use
        ' this width.
        RpLenght = 120
        ' A new document is created for each slip and gets its own page handler, so each slip
        ' prints as a separate job.
        Pdoc = New System.Drawing.Printing.PrintDocument
        AddHandler Pdoc.PrintPage, AddressOf pdoc_PrintPage

        ' The member id and trade id come from the test-server settings when Init.ServerType is
        ' TEST_SERVER, and from the default settings otherwise. Today's date follows them, and the
        ' line is centred to 120.
        OutStr = Utility.PadC("Trader Workstation Trade slip for - " & IIf(Init.ServerType = Init.eCurrEvnt.TEST_SERVER, Init.TDef_Trad_Mem_Id & "/" & Init.TDef_Trade_Id, Init.Def_Trad_Mem_Id & "/" & Init.Def_Trade_Id) & " On " & Date.Today, RpLenght) & vbNewLine
        OutStr = OutStr & SetHeader() & vbNewLine

        ' Byte 78 decides the side. "B" puts quantity, price, client and order id in the BOUGHT
        ' FROM columns and leaves the SOLD TO columns blank. Any other value puts the order id and
        ' series code on the left and the quantity, price and client on the right.
        If System.Text.Encoding.UTF8.GetString(ReplyArr, 78, 1) = "B" Then
            ' Both branches read the same fields: quantity and price as 4-byte numbers at offsets
            ' 34 and 38, and the client as 16 bytes from 42. The order id is 12 bytes from 58, the
            ' series number 4 bytes from 26, the trade id 4 bytes from 30, and the time 8 bytes
            ' from 70.
            OutStr = OutStr & Utility.PadR(Utility.GetNumber(ReplyArr, 34, 4).ToString.Trim, 10)
            ' The raw price is divided by 100, so a stored 12345 prints as 123.45.
            OutStr = OutStr & Utility.PadL((Utility.GetNumber(ReplyArr, 38, 4) / 100).ToString, 10)
            OutStr = OutStr & Utility.PadR(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 42, 16)), 10)
            OutStr = OutStr & Utility.PadR(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 58, 12)), 20)
            OutStr = OutStr & Utility.PadR(Utility.GetSeriesCode(Utility.GetNumber(ReplyArr, 26, 4)), 10)
            OutStr = OutStr & Utility.PadL("", 10)
            OutStr = OutStr & Utility.PadR("", 10)
            OutStr = OutStr & Utility.PadR("", 30)
            OutStr = OutStr & Utility.PadR(Utility.GetNumber(ReplyArr, 30, 4).ToString.Trim, 10)
            ' Mid takes 8 characters starting at position 12 of the string returned by GetTimeStr,
            ' and only that slice appears in the Time column.
            OutStr = OutStr & Utility.PadR(Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 70, 8), False), 12, 8), 10)
        Else
            ' This mirrors the bought row: three blank left columns, then the order id and series
            ' code, then the quantity, price and client under the sold-side captions. The client
            ' is widened to 30 to span the Client and OrdId captions there.
            OutStr = OutStr & Utility.PadR("", 10)
            OutStr = OutStr & Utility.PadL("", 10)
            OutStr = OutStr & Utility.PadR("", 10)
            OutStr = OutStr & Utility.PadR(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 58, 12)), 20)
            OutStr = OutStr & Utility.PadR(Utility.GetSeriesCode(Utility.GetNumber(ReplyArr, 26, 4)), 10)
            OutStr = OutStr & Utility.PadL(Utility.GetNumber(ReplyArr, 34, 4).ToString.Trim, 10)
            OutStr = OutStr & Utility.PadR((Utility.GetNumber(ReplyArr, 38, 4) / 100).ToString, 10)
            OutStr = OutStr & Utility.PadR(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 42, 16)), 30)
            OutStr = OutStr & Utility.PadR(Utility.GetNumber(ReplyArr, 30, 4).ToString.Trim, 10)
            OutStr = OutStr & Utility.PadR(Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 70, 8), False), 12, 8), 10)
        End If

        ''****************  Main Call which sends the slip to our Printer
        Pdoc.Print()
        Return Nothing

    End Function

#End Region

    ''' <summary>
    ''' Handles each broadcast notice. It fetches the body from BCastRouteObj, updates the matching
    ''' market watch array, and checks the alert rules for the updated series. It then appends the
    ''' body to PostBCastFetchArr.
    ''' </summary>
    Private Sub BCastRouteObj_UMSArrived(ByVal UMSType As Integer) Handles BCastRouteObj.UMSArrived
        Dim pBCastReplyBody As Byte()
        Dim strout As String
        Dim intIndex As Int32
        Dim Mesg As String
        Dim boolShowAlert As Boolean = False
        Dim strMsgAlert As String = ""
        pBCastReplyBody = BCastRouteObj.Fetch

        ' Every branch sits inside this check, so while downloading is off each notice is fetched
        ' and then left unused.
        If Init.DownloadFlag = True Then
            If UMSType = 1707 Then
                ' Byte 240 of a 1707 body picks the array. One value sends the update to the DC
                ' array through UpdateMWDCArr, FindSeriesDCId and Init.MWDCArr. Any other value
                ' sends it to the regular array through UpdateMWArr, FindSeriesId and Init.MWArr.
                ' Both paths count the message in Var1 and append the body.
                If pBCastReplyBody(240) = 68 Then
                    ''update mw array
                    Var1 = Var1 + 1
                    If Utility.UpdateMWDCArr(pBCastReplyBody, intIndex) Then
                        ' The series id is read as a 4-byte little-endian number at offset 16. Its
                        ' position in the array becomes intIndex for the reads below.
                        intIndex = Utility.FindSeriesDCId(Utility.GetNumberLE(pBCastReplyBody, 16, 4))
                        If Init.DownloadFlag = True Then
                            ' The fourth argument is an average price: total value divided by
                            ' total volume times the multiplier. For example, a value of 50000
                            ' with volume 100 and multiplier 5 gives 100. When the returned text
                            ' is empty, nothing is shown or written.
                            strout = Utility.CheckAlertSetting(Init.MWDCArr(intIndex).SeriesId, Init.MWDCArr(intIndex).LastTradePrice, Init.MWDCArr(intIndex).TotVol, Init.MWDCArr(intIndex).TotValue / (Init.MWDCArr(intIndex).TotVol * Init.MWDCArr(intIndex).Multiplier), Init.MWDCArr(intIndex).TotValue, boolShowAlert)
                            If strout.Length > 0 Then
                                ' The alert text is written to file whether or not a message box
                                ' is shown; boolShowAlert controls only the box. MsgBox is modal,
                                ' so this handler waits until the user closes it.
                                If boolShowAlert Then
                                    MsgBox(strout, MsgBoxStyle.Exclamation)
                                End If
                                Call Utility.FiredAlertWriteToFile(strout)
                            End If
                        End If
                    End If
                    ' The body is appended whether or not the array update succeeded.
                    PostBCastFetchArr.CQ_Append(pBCastReplyBody, pBCastReplyBody.GetLength(0))
                Else
                    Var1 = Var1 + 1
                    If Utility.UpdateMWArr(pBCastReplyBody, intIndex) Then
                        ' These are the same steps as the DC branch above, but run against
                        ' Init.MWArr.
                        intIndex = Utility.FindSeriesId(Utility.GetNumberLE(pBCastReplyBody, 16, 4))
                        If Init.DownloadFlag = True Then
                            strout = Utility.CheckAlertSetting(Init.MWArr(intIndex).SeriesId, Init.MWArr(intIndex).LastTradePrice, Init.MWArr(intIndex).TotVol, Init.MWArr(intIndex).TotValue / (Init.MWArr(intIndex).TotVol * Init.MWArr(intIndex).Multiplier), Init.MWArr(intIndex).TotValue, boolShowAlert)
                            If strout.Length > 0 Then
                                If boolShowAlert Then
                                    MsgBox(strout, MsgBoxStyle.Exclamation)
                                End If
                                Call Utility.FiredAlertWriteToFile(strout)
                            End If
                        End If
                    End If
                    PostBCastFetchArr.CQ_Append(pBCastReplyBody, pBCastReplyBody.GetLength(0))
                End If
            ElseIf UMSType = 1704 Then 'Normal CP Bcast()

                ' Type 1704 bodies go only to UpdateCP and are not appended to PostBCastFetchArr.
                ' The flag is raised after the update finishes.
                Utility.UpdateCP(pBCastReplyBody)
                Init.CPCalcCompFlag = True
            Else
                ' Any other message type is appended unchanged.
                PostBCastFetchArr.CQ_Append(pBCastReplyBody, pBCastReplyBody.GetLength(0))
            End If
        End If
    End Sub


#Region " Touchline Command "

    ''' <summary>
    ''' Opens a new market watch window styled from the saved default settings. On top of it, a
    ''' modal configuration dialog opens, preset for creating a new window, and it is disposed once
    ''' closed.
    ''' </summary>
    Private Sub CreateTouchlineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateTouchlineToolStripMenuItem.Click

        Dim frm As frmWMConfig
        frm = New frmWMConfig

        ' For a value type, comparing with Nothing tests for the default value. ReadNMCEDefault
        ' therefore runs whenever mwZoomFactor still holds that value, before the window is
        ' styled.
        If Init.mwZoomFactor = Nothing Then
            Call ReadNMCEDefault()
        End If
        CreatMW()

        ' The window becomes a child of this MDI form, and the picture box is pushed back so the
        ' window draws above it.
        frmMarketwatch.MdiParent = Me

        PictureBox1.SendToBack()
        frmMarketwatch.BringToFront()
        frmMarketwatch.Dock = DockStyle.None
        frmMarketwatch.StartPosition = FormStartPosition.CenterScreen
        frmMarketwatch.Show()
        frmMarketwatch.WindowState = FormWindowState.Normal


        ' The dialog's tabs are filled from the window just styled and shown.
        frmMarketwatch.FillWMConfGeneralTab(frm)
        frmMarketwatch.FillWMConfSeriesGrid(frm)
        frmMarketwatch.FillWMConfColSel(frm)
        frmMarketwatch.FillWMConfColor(frm)

        ' CreatMW sets this to True when the named settings exist. Clearing it here makes it False
        ' whether or not they were found.
        frmMarketwatch.MarketModiFlag = False
        With frm
            .TabControl1.SelectedIndex = 0
            .tmpfrmMW = frmMarketwatch
            .isNewMW = True
            .ModiFlag = False
            .txtMWName.Text = ""
        End With
        ' ShowDialog blocks until the dialog closes. Dispose is then needed, because a form shown
        ' modally is only hidden when it closes.
        frm.ShowDialog()
        frm.Dispose()
    End Sub


    ''' <summary>
    ''' Styles frmMarketwatch from the saved settings named "WELLAFEN Default". If no such entry
    ''' exists, the window is left as it is.
    ''' </summary>
    Private Sub CreatMW()

        ' Loads the saved market watch settings and looks up one entry by a fixed name.
        Dim mwObj As Utility.MarketWatchSettings = New Utility.MarketWatchSettings
        Dim mwClsObj As Utility.MWClass

        Dim MWName As String

        ' MakeMWColArr runs before the lookup, whether or not the entry is found.
        Call Utility.MakeMWColArr()

        mwClsObj = mwObj.GetElementByName("WELLAFEN Default")

        If Not mwClsObj Is Nothing Then
            With frmMarketwatch
                .MarketModiFlag = True
                .MarketWatchName = mwClsObj.Name

                .MainGrid.Sheets(0).FrozenColumnCount = mwClsObj.FROZENCOLS
                .MainGrid.Sheets(0).ZoomFactor = mwClsObj.ZOOMLEVEL

                Dim i As Int32
                Dim str As String
                Dim bytHRF As Byte, bytHRFG As Byte, bytHRFB As Byte, bytHRBR As Byte, bytHRBG As Byte, bytHRBB As Byte
                Dim bytORF As Byte, bytORFG As Byte, bytORFB As Byte, bytORBR As Byte, bytORBG As Byte, bytORBB As Byte
                Dim bytERF As Byte, bytERFG As Byte, bytERFB As Byte, bytERBR As Byte, bytERBG As Byte, bytERBB As Byte
                Dim bytSRF As Byte, bytSRFG As Byte, bytSRFB As Byte, bytSBR As Byte, bytSBG As Byte, bytSBB As Byte

                Dim tempfont As String
                Dim tempSize As String
                Dim tempsplit() As String
                Dim tempLen As Integer
                Dim style As String
                Dim intFontStyle As Integer

                Dim strSplit() As String
                Dim strSplitEv() As String
                Dim strSplitSel() As String

                Dim ColorHRB As Color, ColorORB As Color, ColorERB As Color, ColorSRB As Color, ColorHRF As Color, ColorORF As Color, ColorERF As Color, ColorSRF As Color

                str = mwClsObj.HEAD_ROW_FG_BG.ToString()

                ' Each colour setting is a comma list. The first three numbers are the foreground
                ' red, green and blue, and the next three are the background red, green and blue.
                ' For example, "0,0,0,255,255,255" gives black text on white. Entries past the
                ' sixth are ignored, missing ones stay 0, and Val turns any non-numeric text into
                ' 0.
                strSplit = mwClsObj.HEAD_ROW_FG_BG.Split(",")
                For i = 0 To UBound(strSplit)
                    str = strSplit(i)
                    If i = 0 Then bytHRF = Val(str)
                    If i = 1 Then bytHRFG = Val(str)
                    If i = 2 Then bytHRFB = Val(str)
                    If i = 3 Then bytHRBR = Val(str)
                    If i = 4 Then bytHRBG = Val(str)
                    If i = 5 Then bytHRBB = Val(str)
                Next i
                ' The header colours are also stored in Init.HeaderRowBG and Init.HeaderRowFG, so
                ' they stay available after this method returns. The other colours are applied
                ' only to the grid.
                Init.HeaderRowBG = Color.FromArgb(bytHRBR, bytHRBG, bytHRBB)
                Init.HeaderRowFG = Color.FromArgb(bytHRF, bytHRFG, bytHRFB)

                .MainGrid.Sheets(0).ColumnHeader.DefaultStyle.BackColor = Init.HeaderRowBG
                .MainGrid.Sheets(0).ColumnHeader.DefaultStyle.ForeColor = Init.HeaderRowFG

                'ODD
                str = mwClsObj.NOR_ROW_FG_BG_ODD.ToString()
                strSplitEv = mwClsObj.NOR_ROW_FG_BG_ODD.Split(",")
                For i = 0 To UBound(strSplitEv)
                    str = strSplitEv(i)
                    If i = 0 Then bytORF = Val(str)
                    If i = 1 Then bytORFG = Val(str)
                    If i = 2 Then bytORFB = Val(str)
                    If i = 3 Then bytORBR = Val(str)
                    If i = 4 Then bytORBG = Val(str)
                    If i = 5 Then bytORBB = Val(str)
                Next i
                ColorORF = Color.FromArgb(bytORF, bytORFG, bytORFB)
                ColorORB = Color.FromArgb(bytORBR, bytORBG, bytORBB)

                ' AlternatingRows(0) takes the odd-row colours and AlternatingRows(1) takes the
                ' even-row colours.
                .MainGrid.Sheets(0).AlternatingRows(0).ForeColor = ColorORF

                .MainGrid.Sheets(0).AlternatingRows(0).BackColor = ColorORB

                'EVEN
                str = mwClsObj.NOR_ROW_FG_BG_EVEN.ToString()
                strSplit = mwClsObj.NOR_ROW_FG_BG_EVEN.Split(",")
                For i = 0 To UBound(strSplit)
                    str = strSplit(i)
                    If i = 0 Then bytERF = Val(str)
                    If i = 1 Then bytERFG = Val(str)
                    If i = 2 Then bytERFB = Val(str)
                    If i = 3 Then bytERBR = Val(str)
                    If i = 4 Then bytERBG = Val(str)
                    If i = 5 Then bytERBB = Val(str)
                Next i
                ColorERF = Color.FromArgb(bytERF, bytERFG, bytERFB)
                ColorERB = Color.FromArgb(bytERBR, bytERBG, bytERBB)

                .MainGrid.Sheets(0).AlternatingRows(1).ForeColor = ColorERF
                .MainGrid.Sheets(0).AlternatingRows(1).BackColor = ColorERB

                'SELECTION ROW
                str = mwClsObj.SEL_ROW_FG_BG.ToString()
                strSplitSel = mwClsObj.SEL_ROW_FG_BG.Split(",")
                For i = 0 To UBound(strSplitSel)
                    str = strSplitSel(i)
                    If i = 0 Then bytSRF = Val(str)
                    If i = 1 Then bytSRFG = Val(str)
                    If i = 2 Then bytSRFB = Val(str)
                    If i = 3 Then bytSBR = Val(str)
                    If i = 4 Then bytSBG = Val(str)
                    If i = 5 Then bytSBB = Val(str)
                Next i
                ColorSRB = Color.FromArgb(bytSBR, bytSBG, bytSBB)
                ColorSRF = Color.FromArgb(bytSRF, bytSRFG, bytSRFB)

                ' Selected cells use the selection list: its first three numbers set the text
                ' colour and its last three set the background.
                .MainGrid.Sheets(0).SelectionBackColor = ColorSRB

                .MainGrid.Sheets(0).SelectionForeColor = ColorSRF


                'DEFAULT FLAG
                If mwClsObj.IS_DEFAULT = "Y" Then
                    ' Only the exact text "Y" sets this flag; any other value clears it.
                    frmMarketwatch.DefFlag = True
                Else
                    frmMarketwatch.DefFlag = False
                End If

                'BLANKLINE FOR PARTICIPANTS
                If mwClsObj.BLANK_LINE_PRODUCT = "Y" Then
                    frmMarketwatch.BlankLineFlag = True
                Else
                    frmMarketwatch.BlankLineFlag = False
                End If

                'FONTS
                tempfont = ""
                tempSize = ""
                tempfont = mwClsObj.FONT
                ' FONT is split on commas: the first part is the face name, the second the style
                ' name and the last the size in points. For example, "Arial,Bold,9" gives 9-point
                ' bold Arial. At least two parts are needed, since the style is read from index 1.
                tempsplit = tempfont.Split(",")
                style = tempsplit(1)

                ' A style name not listed here leaves intFontStyle at 0, which equals
                ' FontStyle.Regular. BoldItalic adds the two flags to give both styles at once.
                If style = "Regular" Then
                    intFontStyle = FontStyle.Regular
                ElseIf style = "Bold" Then
                    intFontStyle = FontStyle.Bold
                ElseIf style = "Italic" Then
                    intFontStyle = FontStyle.Italic
                ElseIf style = "BoldItalic" Then
                    intFontStyle = FontStyle.Bold + FontStyle.Italic
                ElseIf style = "Underline" Then
                    intFontStyle = FontStyle.Underline
                ElseIf style = "Strikeout" Then
                    intFontStyle = FontStyle.Strikeout
                End If
                .MainGrid.Sheets(0).DefaultStyle.Font = New Font(tempsplit(0).ToString, Val(tempsplit(tempsplit.Length - 1)), intFontStyle, GraphicsUnit.Point)

                ' Only "-1" sets TouchLineActFlag. Any other value leaves the flag as it was
                ' rather than clearing it.
                If mwClsObj.SEL_SERIES = "-1" Then
                    frmMarketwatch.TouchLineActFlag = True
                End If

            End With
        End If

    End Sub

    ''' <summary>
    ''' Applies the same named settings to frmMarketwatchDC, using the DC settings classes and
    ''' MakeMWDCColArr. The colour lists, flags and font string are read exactly as in CreatMW. It
    ''' writes the same Init.HeaderRowBG and Init.HeaderRowFG fields, so whichever of the two
    ''' methods runs last decides them.
    ''' </summary>
    Private Sub CreatMWDC()

        Dim mwObj As Utility.MarketWatchDCSettings = New Utility.MarketWatchDCSettings
        Dim mwClsObj As Utility.MWDCClass

        Dim MWName As String

        Call Utility.MakeMWDCColArr()

        mwClsObj = mwObj.GetElementByName("WELLAFEN Default")

        ' When no entry has that name, frmMarketwatchDC is left as it is.
        If Not mwClsObj Is Nothing Then
            With frmMarketwatchDC
                .MarketModiFlag = True
                .MarketWatchName = mwClsObj.Name

                .MainGrid.Sheets(0).FrozenColumnCount = mwClsObj.FROZENCOLS
                .MainGrid.Sheets(0).ZoomFactor = mwClsObj.ZOOMLEVEL

                Dim i As Int32
                Dim str As String
                Dim bytHRF As Byte, bytHRFG As Byte, bytHRFB As Byte, bytHRBR As Byte, bytHRBG As Byte, bytHRBB As Byte
                Dim bytORF As Byte, bytORFG As Byte, bytORFB As Byte, bytORBR As Byte, bytORBG As Byte, bytORBB As Byte
                Dim bytERF As Byte, bytERFG As Byte, bytERFB As Byte, bytERBR As Byte, bytERBG As Byte, bytERBB As Byte
                Dim bytSRF As Byte, bytSRFG As Byte, bytSRFB As Byte, bytSBR As Byte, bytSBG As Byte, bytSBB As Byte

                Dim tempfont As String
                Dim tempSize As String
                Dim tempsplit() As String
                Dim tempLen As Integer
                Dim style As String
                Dim intFontStyle As Integer

                Dim strSplit() As String
                Dim strSplitEv() As String
                Dim strSplitSel() As String

                Dim ColorHRB As Color, ColorORB As Color, ColorERB As Color, ColorSRB As Color, ColorHRF As Color, ColorORF As Color, ColorERF As Color, ColorSRF As Color

                str = mwClsObj.HEAD_ROW_FG_BG.ToString()

                strSplit = mwClsObj.HEAD_ROW_FG_BG.Split(",")
                For i = 0 To UBound(strSplit)
                    str = strSplit(i)
                    If i = 0 Then bytHRF = Val(str)
                    If i = 1 Then bytHRFG = Val(str)
                    If i = 2 Then bytHRFB = Val(str)
                    If i = 3 Then bytHRBR = Val(str)
                    If i = 4 Then bytHRBG = Val(str)
                    If i = 5 Then bytHRBB = Val(str)
                Next i
                ' These shared Init fields are overwritten here, just as CreatMW overwrites them.
                Init.HeaderRowBG = Color.FromArgb(bytHRBR, bytHRBG, bytHRBB)
                Init.HeaderRowFG = Color.FromArgb(bytHRF, bytHRFG, bytHRFB)

                .MainGrid.Sheets(0).ColumnHeader.DefaultStyle.BackColor = Init.HeaderRowBG
                .MainGrid.Sheets(0).ColumnHeader.DefaultStyle.ForeColor = Init.HeaderRowFG

                'ODD
                str = mwClsObj.NOR_ROW_FG_BG_ODD.ToString()
                strSplitEv = mwClsObj.NOR_ROW_FG_BG_ODD.Split(",")
                For i = 0 To UBound(strSplitEv)
                    str = strSplitEv(i)
                    If i = 0 Then bytORF = Val(str)
                    If i = 1 Then bytORFG = Val(str)
                    If i = 2 Then bytORFB = Val(str)
                    If i = 3 Then bytORBR = Val(str)
                    If i = 4 Then bytORBG = Val(str)
                    If i = 5 Then bytORBB = Val(str)
                Next i
                ColorORF = Color.FromArgb(bytORF, bytORFG, bytORFB)
                ColorORB = Color.FromArgb(bytORBR, bytORBG, bytORBB)

                .MainGrid.Sheets(0).AlternatingRows(0).ForeColor = ColorORF
                .MainGrid.Sheets(0).AlternatingRows(0).BackColor = ColorORB

                'EVEN
                str = mwClsObj.NOR_ROW_FG_BG_EVEN.ToString()
                strSplit = mwClsObj.NOR_ROW_FG_BG_EVEN.Split(",")
                For i = 0 To UBound(strSplit)
                    str = strSplit(i)
                    If i = 0 Then bytERF = Val(str)
                    If i = 1 Then bytERFG = Val(str)
                    If i = 2 Then bytERFB = Val(str)
                    If i = 3 Then bytERBR = Val(str)
                    If i = 4 Then bytERBG = Val(str)
                    If i = 5 Then bytERBB = Val(str)
                Next i
                ColorERF = Color.FromArgb(bytERF, bytERFG, bytERFB)
                ColorERB = Color.FromArgb(bytERBR, bytERBG, bytERBB)

                .MainGrid.Sheets(0).AlternatingRows(1).ForeColor = ColorERF
                .MainGrid.Sheets(0).AlternatingRows(1).BackColor = ColorERB

                'SELECTION ROW
                str = mwClsObj.SEL_ROW_FG_BG.ToString()
                strSplitSel = mwClsObj.SEL_ROW_FG_BG.Split(",")
                For i = 0 To UBound(strSplitSel)
                    str = strSplitSel(i)
                    If i = 0 Then bytSRF = Val(str)
                    If i = 1 Then bytSRFG = Val(str)
                    If i = 2 Then bytSRFB = Val(str)
                    If i = 3 Then bytSBR = Val(str)
                    If i = 4 Then bytSBG = Val(str)
                    If i = 5 Then bytSBB = Val(str)
                Next i
                ColorSRB = Color.FromArgb(bytSBR, bytSBG, bytSBB)
                ColorSRF = Color.FromArgb(bytSRF, bytSRFG, bytSRFB)

                .MainGrid.Sheets(0).SelectionBackColor = ColorSRB
                .MainGrid.Sheets(0).SelectionForeColor = ColorSRF


                'DEFAULT FLAG
                If mwClsObj.IS_DEFAULT = "Y" Then
                    frmMarketwatchDC.DefFlag = True
                Else
                    frmMarketwatchDC.DefFlag = False
                End If

                'BLANKLINE FOR PARTICIPANTS
                If mwClsObj.BLANK_LINE_PRODUCT = "Y" Then
                    frmMarketwatchDC.BlankLineFlag = True
                Else
                    frmMarketwatchDC.BlankLineFlag = False
                End If

                'FONTS
                tempfont = ""
                tempSize = ""
                tempfont = mwClsObj.FONT
                tempsplit = tempfont.Split(",")
                style = tempsplit(1)

                If style = "Regular" Then
                    intFontStyle = FontStyle.Regular
                ElseIf style = "Bold" Then
                    intFontStyle = FontStyle.Bold
                ElseIf style = "Italic" Then
                    intFontStyle = FontStyle.Italic
                ElseIf style = "BoldItalic" Then
                    intFontStyle = FontStyle.Bold + FontStyle.Italic
                ElseIf style = "Underline" Then
                    intFontStyle = FontStyle.Underline
                ElseIf style = "Strikeout" Then
                    intFontStyle = FontStyle.Strikeout
                End If

                ' The face name comes from the first part, the style from the second and the size
                ' from the last, as in CreatMW.
                .MainGrid.Sheets(0).DefaultStyle.Font = New Font(tempsplit(0).ToString, Val(tempsplit(tempsplit.Length - 1)), intFontStyle, GraphicsUnit.Point)


                ' As in CreatMW, only "-1" sets this flag and nothing here clears it.
                If mwClsObj.SEL_SERIES = "-1" Then
                    frmMarketwatchDC.TouchLineActFlag = True
                End If

            End With
        End If


    End Sub

    ''' <summary>
    ''' Shows the query window as a child of this MDI form. It first closes any child already named
    ''' frmMarketWatchQuery, so the form opens fresh each time.
    ''' </summary>
    Private Sub TouchlineQueryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TouchlineQueryToolStripMenuItem.Click

        Dim ChildForm As Form

        For Each ChildForm In Me.MdiChildren
            If ChildForm.Name = "frmMarketWatchQuery" Then
                ChildForm.Close()
            End If
        Next

        ' After a close, this default-instance reference gives a new form, because Visual Basic
        ' creates a fresh default instance once the old one is disposed.
        frmMarketWatchQuery.MdiParent = Me
        PictureBox1.SendToBack()
        frmMarketWatchQuery.BringToFront()
        frmMarketWatchQuery.Dock = DockStyle.None
        frmMarketWatchQuery.StartPosition = FormStartPosition.CenterScreen
        ' The active child's title is read before Show, which would make the query form the active
        ' child. When no child is open, ActiveWinName is left unset.
        If Not ActiveMdiChild Is Nothing Then
            frmMarketWatchQuery.ActiveWinName = ActiveMdiChild.Text
        End If
        frmMarketWatchQuery.Show()
        frmMarketWatchQuery.WindowState = FormWindowState.Normal

    End Sub

#End Region

End Class
