' Builds market watch child windows inside this MDI form from saved layout settings and shows
' them, and closes them again from the menu. ReadNMCEDefaultDC searches
' Utility.MarketWatchDCSettings for the DC layout named "IIBX Default". ReadIsDefaultTrue instead
' takes the element returned by Utility.MarketWatchSettings.GetDefElement. Both turn
' comma-separated colour and font strings into styles on sheet 0 of the new form's MainGrid. Each
' opener then overwrites the HeaderRow and mw members of Start with the values it applied and
' shows the window as an MDI child. CloseAllToolStripMenuItem_Click closes the plain market watch
' windows and clears the check marks on the leading drop-down items.
Imports System
Imports System.Windows.Forms

Imports System.AppDomain
Imports System.Drawing.Color
Imports System.Xml.Serialization
Partial Public Class Start
    Inherits System.Windows.Forms.Form

#Region "Variable Declarations"

#End Region


#Region "Event Handlers"

#Region "Normal Events"

#Region "IIBX Default"
    ''' <summary>
    ''' Returns no value, so callers get Nothing. The DC form is created once, before the search. If
    ''' no saved entry is named "IIBX Default", nothing is shown. If several are, the same form is
    ''' restyled and shown for each one, and the last match's settings are the ones kept.
    ''' </summary>
    Public Function ReadNMCEDefaultDC()
        Dim userDef As New Utility.MarketWatchDCSettings
        Dim oWMDBC As New frmWMDCConfig
        Dim oMarketWatchDBC As New frmMarketwatchDC
        ' The "MWDC" tag lets CloseAllToolStripMenuItem_Click tell DC windows apart from plain
        ' ones, which are tagged "MW". Those handlers leave DC windows open even though their
        ' titles also start with "Market Watch".
        oMarketWatchDBC.Tag = "MWDC"
        'Load Default MarketWatch
        Dim MW As Utility.MWDCClass

        Dim RowFgAlternateOdd As String = ""
        Dim RowFgAlternateEven As String = ""
        Dim strSplit() As String
        Dim intCounter As Integer
        Dim strFontSplit() As String
        Dim strFntStyle As String
        Dim intFontstyle As Integer
        Dim strHRFGBG() As String
        Dim strNorRFGBGOdd() As String
        Dim strSelRFGBG() As String
        Dim intRFGBotton As Byte, intRFGTop As Byte, intRFGMiddle As Byte, intRBG As Byte, intCBG As Byte, intYBG As Byte
        Dim intRSBotton As Byte, intRSTop As Byte, intRSMiddle As Byte, intRSBG As Byte, intCSBG As Byte, intYSBG As Byte
        Dim intRNFGBottonOdd As Byte, intRNFGMiddleOdd As Byte, intRNFGTopOdd As Byte, intNBGOdd As Byte
        Dim intUOddBG As Byte, intLOddBG As Byte, intLSBG As Byte, intUSBG As Byte, intMSBG As Byte
        Dim intRNFGBottonEven As Byte, intRNFGMiddleEven As Byte, intRNFGTopEven As Byte, intNBGEven As Byte
        Dim intUEvenBG As Byte, intLEvenBG As Byte
        Dim clrRFGOdd As System.Drawing.Color
        Dim clrRBGOdd As System.Drawing.Color
        Dim clrRFGEven As System.Drawing.Color
        Dim clrRBGEven As System.Drawing.Color
        Dim sbg As System.Drawing.Color
        Dim sfg As System.Drawing.Color
        Dim LoadMW As String = "IIBX Default"
        ' Runs before any settings are read or applied, as it also does in ReadIsDefaultTrue.
        Call Utility.MakeMWColArr()
        'To check value of ismarketwatchactive
        Dim IsMarketWatchActive As Boolean
        If IsMarketWatchActive = False Then
            ' Loads the saved DC layouts into userDef.MWDCDet, which the loop below scans by Name.
            userDef.ReadSettings()
            Dim intcount As Integer
            For intcount = 0 To userDef.MWDCDet.Count - 1
                If CType(userDef.MWDCDet(intcount), Utility.MWDCClass).Name = LoadMW Then
                    MW = CType(userDef.MWDCDet(intcount), Utility.MWDCClass)
                    ' Every grid style below goes to sheet 0 of MainGrid, the only sheet this code
                    ' touches.
                    With oMarketWatchDBC.MainGrid.Sheets(0)
                        oMarketWatchDBC.MarketModiFlag = True
                        oMarketWatchDBC.MarketWatchName = MW.Name
                        .FrozenColumnCount = MW.FROZENCOLS
                        .ZoomFactor = MW.ZOOMLEVEL

                        RowFgAlternateOdd = MW.HEAD_ROW_FG_BG
                        ' The header string holds six numbers: the first three are the foreground
                        ' red, green and blue, and the next three are the background. For example,
                        ' "0,0,128,255,255,255" gives navy text on a white header. A missing field
                        ' leaves its Byte at 0, and fields past the sixth are ignored. Val turns
                        ' non-numeric text into 0, and a value outside 0 to 255 fails when it is
                        ' converted to Byte.
                        strHRFGBG = MW.HEAD_ROW_FG_BG.Split(",")
                        For intCounter = 0 To UBound(strHRFGBG) ' Determine the split array size.
                            RowFgAlternateOdd = strHRFGBG(intCounter)
                            If intCounter = 0 Then intRFGTop = Val(RowFgAlternateOdd)
                            If intCounter = 1 Then intRFGMiddle = Val(RowFgAlternateOdd)
                            If intCounter = 2 Then intRFGBotton = Val(RowFgAlternateOdd)

                            If intCounter = 3 Then intRBG = Val(RowFgAlternateOdd)
                            If intCounter = 4 Then intCBG = Val(RowFgAlternateOdd)
                            If intCounter = 5 Then intYBG = Val(RowFgAlternateOdd)
                        Next

                        ' HeaderRowBG and HeaderRowFG are members of Start, not locals, so they
                        ' keep these colours after the method returns.
                        HeaderRowBG = System.Drawing.Color.FromArgb(intRBG, intCBG, intYBG)
                        HeaderRowFG = System.Drawing.Color.FromArgb(intRFGTop, intRFGMiddle, intRFGBotton)
                        .ColumnHeader.DefaultStyle.BackColor = HeaderRowBG
                        .ColumnHeader.DefaultStyle.ForeColor = HeaderRowFG

                        RowFgAlternateOdd = MW.NOR_ROW_FG_BG_ODD
                        ' The odd-row string uses the same six-number layout as the header, and
                        ' its two colours go to AlternatingRows(0).
                        strNorRFGBGOdd = MW.NOR_ROW_FG_BG_ODD.Split(",")
                        For intCounter = 0 To UBound(strNorRFGBGOdd) ' Determine the split array size.
                            RowFgAlternateOdd = strNorRFGBGOdd(intCounter)
                            If intCounter = 0 Then intRNFGTopOdd = Val(RowFgAlternateOdd)
                            If intCounter = 1 Then intRNFGMiddleOdd = Val(RowFgAlternateOdd)
                            If intCounter = 2 Then intRNFGBottonOdd = Val(RowFgAlternateOdd)
                            If intCounter = 3 Then intUOddBG = Val(RowFgAlternateOdd)
                            If intCounter = 4 Then intLOddBG = Val(RowFgAlternateOdd)
                            If intCounter = 5 Then intNBGOdd = Val(RowFgAlternateOdd)
                        Next
                        clrRFGOdd = System.Drawing.Color.FromArgb(intRNFGTopOdd, intRNFGMiddleOdd, intRNFGBottonOdd)
                        clrRBGOdd = System.Drawing.Color.FromArgb(intUOddBG, intLOddBG, intNBGOdd)
                        .AlternatingRows(0).ForeColor = clrRFGOdd
                        .AlternatingRows(0).BackColor = clrRBGOdd

                        RowFgAlternateEven = MW.NOR_ROW_FG_BG_EVEN.ToString()
                        ' The even-row string is parsed the same way into AlternatingRows(1). It
                        ' reuses the strNorRFGBGOdd array, whose odd-row values have already been
                        ' applied by this point.
                        strNorRFGBGOdd = MW.NOR_ROW_FG_BG_EVEN.Split(",")
                        For intCounter = 0 To UBound(strNorRFGBGOdd) ' Determine the split array size.
                            RowFgAlternateEven = strNorRFGBGOdd(intCounter)
                            If intCounter = 0 Then intRNFGTopEven = Val(RowFgAlternateEven)
                            If intCounter = 1 Then intRNFGMiddleEven = Val(RowFgAlternateEven)
                            If intCounter = 2 Then intRNFGBottonEven = Val(RowFgAlternateEven)
                            If intCounter = 3 Then intUEvenBG = Val(RowFgAlternateEven)
                            If intCounter = 4 Then intLEvenBG = Val(RowFgAlternateEven)
                            If intCounter = 5 Then intNBGEven = Val(RowFgAlternateEven)
                        Next
                        clrRFGEven = System.Drawing.Color.FromArgb(intRNFGTopEven, intRNFGMiddleEven, intRNFGBottonEven)
                        clrRBGEven = System.Drawing.Color.FromArgb(intUEvenBG, intLEvenBG, intNBGEven)
                        .AlternatingRows(1).ForeColor = clrRFGEven
                        .AlternatingRows(1).BackColor = clrRBGEven

                        RowFgAlternateEven = MW.SEL_ROW_FG_BG.ToString()
                        ' The selection string keeps the same foreground-then-background order.
                        ' Fields 0 to 2 end up in SelectionForeColor and fields 3 to 5 in
                        ' SelectionBackColor, even though they pass through locals named sbg and
                        ' sfg respectively.
                        strSelRFGBG = MW.SEL_ROW_FG_BG.Split(",")
                        For intCounter = 0 To UBound(strSelRFGBG) ' Determine the split array size.
                            RowFgAlternateEven = strSelRFGBG(intCounter)
                            If intCounter = 0 Then intRSTop = Val(RowFgAlternateEven)
                            If intCounter = 1 Then intRSMiddle = Val(RowFgAlternateEven)
                            If intCounter = 2 Then intRSBotton = Val(RowFgAlternateEven)
                            If intCounter = 3 Then intLSBG = Val(RowFgAlternateEven)
                            If intCounter = 4 Then intUSBG = Val(RowFgAlternateEven)
                            If intCounter = 5 Then intMSBG = Val(RowFgAlternateEven)
                        Next
                        sfg = System.Drawing.Color.FromArgb(intLSBG, intUSBG, intMSBG)
                        sbg = System.Drawing.Color.FromArgb(intRSTop, intRSMiddle, intRSBotton)
                        .SelectionBackColor = sfg
                        .SelectionForeColor = sbg
                        ' Only the exact value "Y" sets this flag, and any other value clears it;
                        ' BLANK_LINE_PRODUCT below follows the same rule.
                        If MW.IS_DEFAULT = "Y" Then
                            oMarketWatchDBC.DefFlag = True
                        Else
                            oMarketWatchDBC.DefFlag = False
                        End If
                        If MW.BLANK_LINE_PRODUCT = "Y" Then
                            oMarketWatchDBC.BlankLineFlag = True
                        Else
                            oMarketWatchDBC.BlankLineFlag = False
                        End If
                        ' The font string is read as family, style name and point size, so
                        ' "Arial,Bold,10" gives 10-point bold Arial. With fewer than two fields,
                        ' strFontSplit(1) throws, and with fewer than three, strFontSplit(2)
                        ' throws below.
                        strFontSplit = MW.FONT.Split(",")
                        ' Style names map to System.Drawing.FontStyle values, and BoldItalic is 3,
                        ' the Bold and Italic flags combined. An unrecognised name leaves
                        ' intFontstyle unchanged. That is 0 (Regular) on the first match, or the
                        ' previous match's style when several entries match.
                        If strFontSplit(1) = "Regular" Then
                            intFontstyle = 0
                        ElseIf strFontSplit(1) = "Bold" Then
                            intFontstyle = 1
                        ElseIf strFontSplit(1) = "Italic" Then
                            intFontstyle = 2
                        ElseIf strFontSplit(1) = "BoldItalic" Then
                            intFontstyle = 3
                        ElseIf strFontSplit(1) = "Underline" Then
                            intFontstyle = 4
                        ElseIf strFontSplit(1) = "Strikeout" Then
                            intFontstyle = 8
                        End If
                        ' Val parses the size, so "10.5" gives 10.5 points, while non-numeric text
                        ' gives 0, which the Font constructor rejects.
                        .DefaultStyle.Font = New System.Drawing.Font(strFontSplit(0).ToString(), Val(strFontSplit(2)), intFontstyle, System.Drawing.GraphicsUnit.Point)
                        ' TouchLineActFlag is only ever set to True here; for any other SEL_SERIES
                        ' value the form keeps whatever value it already had.
                        If MW.SEL_SERIES = "-1" Then
                            oMarketWatchDBC.TouchLineActFlag = True
                        End If
                    End With
                    ' PictureBox1 is sent to the back of Start's controls before the new child is
                    ' raised to the front.
                    oMarketWatchDBC.MdiParent = Me
                    PictureBox1.SendToBack()
                    oMarketWatchDBC.BringToFront()
                    oMarketWatchDBC.Dock = DockStyle.None
                    oMarketWatchDBC.WindowState = System.Windows.Forms.FormWindowState.Normal
                    oMarketWatchDBC.Location = New System.Drawing.Point(0, 0)
                    oMarketWatchDBC.Text = "Market Watch (DC)[ " & LoadMW & " ]"
                    oMarketWatchDBC.StartPosition = FormStartPosition.CenterScreen
                    ' From here the mw members of Start are overwritten with the values just
                    ' applied, so after the call they describe this DC window rather than any
                    ' earlier one.
                    mwSource = LoadMW
                    mwFrozenColumnCount = MW.FROZENCOLS
                    mwZoomFactor = MW.ZOOMLEVEL
                    mwHeaderRowBG = HeaderRowBG
                    mwHeaderRowFG = HeaderRowFG
                    mwNormalOddFG = clrRFGOdd
                    mwNormalOddBG = clrRBGOdd
                    mwNormalEvenFG = clrRFGEven
                    mwNormalEvenBG = clrRBGEven
                    mwSelectedRBG = sfg
                    mwSelectedRFG = sbg
                    ' mwDefaultFont gets its own Font built from the same fields, not the instance
                    ' assigned to the grid.
                    mwDefaultFont = New System.Drawing.Font(strFontSplit(0).ToString(), Val(strFontSplit(2)), intFontstyle, System.Drawing.GraphicsUnit.Point)
                    ' Show is non-modal and returns at once, so the window stays open after this
                    ' method ends.
                    oMarketWatchDBC.Show()
                End If
            Next
        End If
    End Function

#End Region

    ''' <summary>
    ''' Opens a plain market watch window for the element returned by userDef.GetDefElement, reading
    ''' the same string formats as ReadNMCEDefaultDC. Unlike that method, it has no name search and
    ''' no loop, so each call creates at most one window. It also returns no value.
    ''' </summary>
    Public Function ReadIsDefaultTrue()
        Dim MW As Utility.MWClass
        Dim userDef As New Utility.MarketWatchSettings
        Dim oWMBC As New frmWMConfig
        Dim oMarketWatchBC As New frmMarketwatch
        ' CloseAllToolStripMenuItem_Click closes a window only when it has this "MW" tag and the
        ' "Market Watch" title prefix set below.
        oMarketWatchBC.Tag = "MW"
        Dim intRFGBotton As Byte, intRFGTop As Byte, intRFGMiddle As Byte, intRBG As Byte, intCBG As Byte, intYBG As Byte
        Dim intRNFGBottonOdd As Byte, intRNFGMiddleOdd As Byte, intRNFGTopOdd As Byte, intNBGOdd As Byte, intUOddBG As Byte, intLOddBG As Byte
        Dim intRNFGBottonEven As Byte, intRNFGMiddleEven As Byte, intRNFGTopEven As Byte, intNBGEven As Byte, intUEvenBG As Byte, intLEvenBG As Byte
        Dim intRSBotton As Byte, intRSTop As Byte, intRSMiddle As Byte, intLSBG As Byte, intUSBG As Byte, intMSBG As Byte
        Dim clrRFGOdd As System.Drawing.Color
        Dim clrRBGOdd As System.Drawing.Color
        Dim clrRFGEven As System.Drawing.Color
        Dim clrRBGEven As System.Drawing.Color
        Dim sbg As System.Drawing.Color
        Dim sfg As System.Drawing.Color
        Dim intCounter As Integer
        Dim RowFgAlternateOdd As String = ""
        Dim RowFgAlternateEven As String = ""
        Call Utility.MakeMWColArr()
        'Load Default MarketWatch
        MW = userDef.GetDefElement()
        Dim strRowColor As String
        Dim strHRFGBG() As String
        Dim strNorRFGBGOdd() As String
        Dim strNorRFGBGEven() As String
        Dim strSelRFGBG() As String
        Dim strFontSplit() As String
        Dim intFontstyle As Integer
        Dim LoadMW As String
        With oMarketWatchBC
            With .MainGrid.Sheets(0)
                oMarketWatchBC.MarketModiFlag = True
                LoadMW = MW.Name
                oMarketWatchBC.MarketWatchName = MW.Name
                .FrozenColumnCount = MW.FROZENCOLS
                .ZoomFactor = MW.ZOOMLEVEL

                strRowColor = MW.HEAD_ROW_FG_BG.ToString()
                ' This uses the same six-number layout as in ReadNMCEDefaultDC: foreground red,
                ' green and blue, then background red, green and blue, with missing fields left at
                ' 0.
                strHRFGBG = MW.HEAD_ROW_FG_BG.Split(",")
                For intCounter = 0 To UBound(strHRFGBG) ' Determine the split array size.
                    strRowColor = strHRFGBG(intCounter)
                    If intCounter = 0 Then intRFGTop = Val(strRowColor)
                    If intCounter = 1 Then intRFGMiddle = Val(strRowColor)
                    If intCounter = 2 Then intRFGBotton = Val(strRowColor)
                    If intCounter = 3 Then intRBG = Val(strRowColor)
                    If intCounter = 4 Then intCBG = Val(strRowColor)
                    If intCounter = 5 Then intYBG = Val(strRowColor)
                Next
                HeaderRowBG = System.Drawing.Color.FromArgb(intRBG, intCBG, intYBG)
                HeaderRowFG = System.Drawing.Color.FromArgb(intRFGTop, intRFGMiddle, intRFGBotton)
                .ColumnHeader.DefaultStyle.BackColor = HeaderRowBG
                .ColumnHeader.DefaultStyle.ForeColor = HeaderRowFG

                strRowColor = MW.NOR_ROW_FG_BG_ODD.ToString()
                strNorRFGBGOdd = MW.NOR_ROW_FG_BG_ODD.Split(",")
                For intCounter = 0 To UBound(strNorRFGBGOdd) ' Determine the split array size.
                    strRowColor = strNorRFGBGOdd(intCounter)
                    If intCounter = 0 Then intRNFGTopOdd = Val(strRowColor)
                    If intCounter = 1 Then intRNFGMiddleOdd = Val(strRowColor)
                    If intCounter = 2 Then intRNFGBottonOdd = Val(strRowColor)
                    If intCounter = 3 Then intUOddBG = Val(strRowColor)
                    If intCounter = 4 Then intLOddBG = Val(strRowColor)
                    If intCounter = 5 Then intNBGOdd = Val(strRowColor)
                Next
                clrRFGOdd = System.Drawing.Color.FromArgb(intRNFGTopOdd, intRNFGMiddleOdd, intRNFGBottonOdd)
                clrRBGOdd = System.Drawing.Color.FromArgb(intUOddBG, intLOddBG, intNBGOdd)
                .AlternatingRows(0).ForeColor = clrRFGOdd
                .AlternatingRows(0).BackColor = clrRBGOdd

                strRowColor = MW.NOR_ROW_FG_BG_EVEN.ToString()
                strNorRFGBGEven = MW.NOR_ROW_FG_BG_EVEN.Split(",")
                For intCounter = 0 To UBound(strNorRFGBGEven) ' Determine the split array size.
                    strRowColor = strNorRFGBGEven(intCounter)
                    If intCounter = 0 Then intRNFGTopEven = Val(strRowColor)
                    If intCounter = 1 Then intRNFGMiddleEven = Val(strRowColor)
                    If intCounter = 2 Then intRNFGBottonEven = Val(strRowColor)
                    If intCounter = 3 Then intUEvenBG = Val(strRowColor)
                    If intCounter = 4 Then intLEvenBG = Val(strRowColor)
                    If intCounter = 5 Then intNBGEven = Val(strRowColor)
                Next
                clrRFGEven = System.Drawing.Color.FromArgb(intRNFGTopEven, intRNFGMiddleEven, intRNFGBottonEven)
                clrRBGEven = System.Drawing.Color.FromArgb(intUEvenBG, intLEvenBG, intNBGEven)
                .AlternatingRows(1).ForeColor = clrRFGEven
                .AlternatingRows(1).BackColor = clrRBGEven

                strRowColor = MW.SEL_ROW_FG_BG.ToString()
                strSelRFGBG = MW.SEL_ROW_FG_BG.Split(",")
                For intCounter = 0 To UBound(strSelRFGBG) ' Determine the split array size.
                    strRowColor = strSelRFGBG(intCounter)
                    If intCounter = 0 Then intRSTop = Val(strRowColor)
                    If intCounter = 1 Then intRSMiddle = Val(strRowColor)
                    If intCounter = 2 Then intRSBotton = Val(strRowColor)
                    If intCounter = 3 Then intLSBG = Val(strRowColor)
                    If intCounter = 4 Then intUSBG = Val(strRowColor)
                    If intCounter = 5 Then intMSBG = Val(strRowColor)
                Next
                ' As in the DC opener, fields 0 to 2 of the selection string become
                ' SelectionForeColor through sbg, and fields 3 to 5 become SelectionBackColor
                ' through sfg.
                sfg = System.Drawing.Color.FromArgb(intLSBG, intUSBG, intMSBG)
                sbg = System.Drawing.Color.FromArgb(intRSTop, intRSMiddle, intRSBotton)
                .SelectionBackColor = sfg
                .SelectionForeColor = sbg
                If MW.IS_DEFAULT = "Y" Then
                    oMarketWatchBC.DefFlag = True
                Else
                    oMarketWatchBC.DefFlag = False
                End If
                If MW.BLANK_LINE_PRODUCT = "Y" Then
                    oMarketWatchBC.BlankLineFlag = True
                Else
                    oMarketWatchBC.BlankLineFlag = False
                End If
                ' The first field is the family and the second the style name, mapped to FontStyle
                ' as in ReadNMCEDefaultDC.
                strFontSplit = MW.FONT.Split(",")
                If strFontSplit(1) = "Regular" Then
                    intFontstyle = 0
                ElseIf strFontSplit(1) = "Bold" Then
                    intFontstyle = 1
                ElseIf strFontSplit(1) = "Italic" Then
                    intFontstyle = 2
                ElseIf strFontSplit(1) = "BoldItalic" Then
                    intFontstyle = 3
                ElseIf strFontSplit(1) = "Underline" Then
                    intFontstyle = 4
                ElseIf strFontSplit(1) = "Strikeout" Then
                    intFontstyle = 8
                End If
                ' Here the size is the last field rather than the third. "Arial,Bold,10" gives 10,
                ' and a string with extra fields before the size still takes its final number. A
                ' two-field string such as "Arial,Bold" makes Val read the style name and return
                ' 0, which the Font constructor rejects.
                .DefaultStyle.Font = New System.Drawing.Font(strFontSplit(0).ToString(), Val(strFontSplit(strFontSplit.Length - 1)), intFontstyle, System.Drawing.GraphicsUnit.Point)
                If MW.SEL_SERIES = "-1" Then
                    oMarketWatchBC.TouchLineActFlag = True
                End If
            End With
            oMarketWatchBC.MdiParent = Me
            PictureBox1.SendToBack()
            oMarketWatchBC.BringToFront()
            oMarketWatchBC.Dock = DockStyle.None
            oMarketWatchBC.WindowState = System.Windows.Forms.FormWindowState.Normal
            oMarketWatchBC.Location = New System.Drawing.Point(0, 0)
            ' The title starts with the twelve characters "Market Watch", the prefix that
            ' CloseAllToolStripMenuItem_Click compares.
            oMarketWatchBC.Text = "Market Watch [ " & LoadMW & " ]"
            ' The mw members are overwritten with this window's settings, so whichever opener ran
            ' last, of either kind, decides what they hold.
            mwSource = LoadMW
            mwFrozenColumnCount = MW.FROZENCOLS
            mwZoomFactor = MW.ZOOMLEVEL
            mwHeaderRowBG = HeaderRowBG
            mwHeaderRowFG = HeaderRowFG
            mwNormalOddBG = clrRBGOdd
            mwNormalOddFG = clrRFGOdd
            mwNormalEvenFG = clrRFGEven
            mwNormalEvenBG = clrRBGEven
            mwSelectedRBG = sfg
            mwSelectedRFG = sbg
            mwDefaultFont = New System.Drawing.Font(strFontSplit(0).ToString(), Val(strFontSplit(strFontSplit.Length - 1)), intFontstyle, System.Drawing.GraphicsUnit.Point)
            oMarketWatchBC.StartPosition = FormStartPosition.CenterScreen
            oMarketWatchBC.Show()
        End With
    End Function

    ''' <summary>
    ''' Closes every MDI child whose title begins with "Market Watch" and whose Tag is "MW", then
    ''' clears the check marks on all but the last four drop-down items.
    ''' </summary>
    Private Sub CloseAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseAllToolStripMenuItem.Click
        Dim strCaption As String
        Dim strMW As String = "Market Watch"
        Dim strTag As String = "MW"
        ' The item count is taken once, before any window closes, and fixes the range of the
        ' unchecking loop.
        Dim intItemCount As Integer = ToolStripDropDownButton1.DropDownItems.Count
        Dim intCounter As Integer
        Dim mnuItem As ToolStripMenuItem
        ' MdiChildren returns an array of the current children, so closing forms inside the loop
        ' does not disturb the enumeration.
        For Each frm As Form In MdiChildren
            ' Left returns the whole title when it is shorter than 12 characters, so a title like
            ' that can never match.
            strCaption = Microsoft.VisualBasic.Left(frm.Text, 12)
            ' DC windows, tagged "MWDC", share the title prefix but fail the Tag test, so they
            ' stay open.
            If strCaption = strMW And frm.Tag = strTag Then frm.Close()
        Next
        ' The last four items are left alone. With 9 items the loop covers indices 0 to 4, and
        ' with four or fewer items it does not run at all.
        For intCounter = 0 To intItemCount - 5
            ' Every item in that range must be a ToolStripMenuItem; any other item type there
            ' makes the cast throw.
            mnuItem = CType(ToolStripDropDownButton1.DropDownItems(intCounter), ToolStripMenuItem)
            If mnuItem.Checked Then mnuItem.Checked = False
        Next
    End Sub

#End Region

#End Region


End Class
