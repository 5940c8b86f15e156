' Turns the settings on this configuration form into a saved market watch profile, applies them to
' the open market watch window held in tmpfrmMW, and exports a spread grid to Excel or XML.
' MakeLineStr reads the general, series, column and color tabs. It styles and filters the target
' grid, packs each setting into comma-separated strings on a Utility.MWDCClass, and then adds or
' replaces that profile through Utility.MarketWatchDCSettings, depending on ModiFlag. Afterwards
' it rebuilds the profile entries in Start's drop-down and syncs the open market watch windows.
' ExportGrid removes the columns unchecked in ExpGrid and then saves through the file name chosen
' in ExportToExcelFile or ExportToFile, according to ExcelFlag, ExcelWithHDFlag or XMLFlag.
Option Explicit On 

Imports System.IO
Imports System.IO.Compression
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Partial Public Class frmWMDCConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the profile in a fixed order: the general tab values, then the series filter, the
    ''' column list, the per-column colors, and finally persistence and the menu refresh. The later
    ''' menu steps read MWDCObj.Name and IS_DEFAULT, which must already be filled in when they run.
    ''' </summary>
    Public Function MakeLineStr()

        Dim ptmpfrmMW As frmMarketwatchDC
        Dim NrmStr, Tstr As String
        Dim ExchangeNo As Integer
        Dim UInfotmp As String
        Dim DFlag As Boolean
        Dim ChkStr As Boolean = False
        Dim MWDCObj As New Utility.MWDCClass
        Dim GeneralObj As New Utility.MarketWatchDCSettings
        Dim ChkObj As New Utility.MWDCClass
        Dim UIObj As New Utility.MWDCClass
        Dim cellTasc As ButtonCellType = New ButtonCellType()
        Dim cellTdesc As ButtonCellType = New ButtonCellType()
        Dim cellTstt As ButtonCellType = New ButtonCellType()
        Dim cellTltp As ButtonCellType = New ButtonCellType()
        Dim cellTNC As ButtonCellType = New ButtonCellType()
        Dim cellTPC As ButtonCellType = New ButtonCellType()
        Dim DefaultExi As Boolean
        Dim FoundDef As Boolean
        Dim ODDRow_ForeC As Color
        Dim ODDRow_BackC As Color
        Dim EvenRow_ForeC As Color
        Dim EvenRow_BackC As Color
        Dim SelRow_ForeC As Color
        Dim SelRow_BackC As Color
        Dim HeaderRowBG As Color
        Dim HeaderRowFG As Color
        Dim HeaderString As String
        Dim itemp As Integer
        Dim mnuitem As ToolStripMenuItem
        Dim MrkProjName As String
        Dim tmpMW As String
        Dim ProjName As String
        Dim Pname As String
        Dim i As Integer   'Counter Variable
        Dim XmlFileCK As File
        Dim FileName As String
        Dim XmlFile As File
        Dim fsComp As Stream
        Dim WrtComp As StreamWriter
        Dim CompStr As String

        Dim SubStr, TouchSubStr, Groupstr As String
        Dim Mainrcount As Integer = 0 ' rowcounter for main table
        Dim newrow, sjj As Integer
        Dim tmpfrmMW2 As New frmMarketwatchDC
        tmpfrmMW2.Tag = "MWDC"
        Dim SerStr As String = ""
        Dim ColStr As String = ""
        'Now assign the general tab values to database values
        Init.MWName = txtMWName.Text
        ' The up-down values are Decimal, so CInt rounds the frozen column count and CDbl keeps
        ' the zoom factor fractional.
        Init.FrozenCl = CInt(udFrozenCl.Value)
        Init.ZoomLevel = CDbl(udZoomFactor.Value)
        Init.HeaderRowBG = lblHBG.BackColor
        Dim HRBG_r As Byte = Init.HeaderRowBG.R
        Dim HRBG_g As Byte = Init.HeaderRowBG.G
        Dim HRBG_b As Byte = Init.HeaderRowBG.B
        Init.HeaderRowFG = lblHDFG.BackColor
        Dim HRFG_r As Byte = Init.HeaderRowFG.R
        Dim HRFG_g As Byte = Init.HeaderRowFG.G
        Dim HRFG_b As Byte = Init.HeaderRowFG.B
        Dim c1 As Color = lblForeColor.BackColor
        Dim ODDRow_FG_r As Byte = c1.R
        Dim ODDRow_FG_g As Byte = c1.G
        Dim ODDRow_FG_b As Byte = c1.B
        Dim c2 As Color = lblBackColor.BackColor
        Dim ODDRow_BG_r As Byte = c2.R
        Dim ODDRow_BG_g As Byte = c2.G
        Dim ODDRow_BG_b As Byte = c2.B
        Dim c3 As Color = lblERowFG.BackColor
        Dim EvenRow_FG_r As Byte = c3.R
        Dim EvenRow_FG_g As Byte = c3.G
        Dim EvenRow_FG_b As Byte = c3.B
        Dim c4 As Color = lblERBG.BackColor
        Dim EvenRow_BG_r As Byte = c4.R
        Dim EvenRow_BG_g As Byte = c4.G
        Dim EvenRow_BG_b As Byte = c4.B
        Dim c5 As Color = lblSRowFG.BackColor
        Dim SelRow_FG_r As Byte = c5.R
        Dim SelRow_FG_g As Byte = c5.G
        Dim SelRow_FG_b As Byte = c5.B
        Dim c6 As Color = lblSRowBG.BackColor
        Dim SelRow_BG_r As Byte = c6.R
        Dim SelRow_BG_g As Byte = c6.G
        Dim SelRow_BG_b As Byte = c6.B
        ' TmpFont is read here before the menu rebuild further down reassigns it to a bold menu
        ' font, so this order matters.
        Init.DefFont = TmpFont

        ' SetDef and Bline are form-level fields that mirror the two checkboxes for code outside
        ' this method.
        If ChkSetDef.Checked Then
            SetDef = True
        Else
            SetDef = False
        End If
        If ChkBlnkLine.Checked Then
            Bline = True
        Else
            Bline = False
        End If
        ' The styling goes to the existing window in the tmpfrmMW field, not to the local
        ' tmpfrmMW2 created above.
        With tmpfrmMW
            DFlag = .DefFlag
            .Text = "Market Watch (DC)[ " & txtMWName.Text & " ]"
            With .MainGrid.Sheets(0)
                .ColumnHeader.DefaultStyle.BackColor = Init.HeaderRowBG
                .ColumnHeader.DefaultStyle.ForeColor = Init.HeaderRowFG
                .SelectionBackColor = c6
                .SelectionForeColor = c5
                ' The odd-row colors go to alternating style 0 and the even-row colors to style 1.
                .AlternatingRows(0).ForeColor = c1
                .AlternatingRows(0).BackColor = c2
                .AlternatingRows(1).ForeColor = c3
                .AlternatingRows(1).BackColor = c4
                .DefaultStyle.Font = Init.DefFont
                .FrozenColumnCount = Init.FrozenCl
                .ZoomFactor = CSng(udZoomFactor.Value)
            End With
        End With
        MWDCObj.Name = Init.MWName
        MWDCObj.FROZENCOLS = Init.FrozenCl.ToString
        MWDCObj.ZOOMLEVEL = Init.ZoomLevel.ToString
        ' The stored order is foreground RGB and then background RGB; for example, white text on
        ' black gives "255,255,255,0,0,0".
        HeaderString = HRFG_r.ToString & "," & HRFG_g.ToString & "," & HRFG_b.ToString & ","
        HeaderString = HeaderString & HRBG_r.ToString & "," & HRBG_g.ToString & "," & HRBG_b.ToString
        MWDCObj.HEAD_ROW_FG_BG = HeaderString
        ' Trim on a Byte yields its decimal text, so these strings have the same "r,g,b,r,g,b"
        ' shape as the header string.
        HeaderString = Trim(ODDRow_FG_r) & "," & Trim(ODDRow_FG_g) & "," & Trim(ODDRow_FG_b) & ","
        HeaderString = HeaderString & Trim(ODDRow_BG_r) & "," & Trim(ODDRow_BG_g) & "," & Trim(ODDRow_BG_b)
        MWDCObj.NOR_ROW_FG_BG_ODD = HeaderString
        HeaderString = Trim(EvenRow_FG_r) & "," & Trim(EvenRow_FG_g) & "," & Trim(EvenRow_FG_b) & ","
        HeaderString = HeaderString & Trim(EvenRow_BG_r) & "," & Trim(EvenRow_BG_g) & "," & Trim(EvenRow_BG_b)
        MWDCObj.NOR_ROW_FG_BG_EVEN = HeaderString
        HeaderString = Trim(SelRow_FG_r) & "," & Trim(SelRow_FG_g) & "," & Trim(SelRow_FG_b) & ","
        HeaderString = HeaderString & Trim(SelRow_BG_r) & "," & Trim(SelRow_BG_g) & "," & Trim(SelRow_BG_b)
        MWDCObj.SEL_ROW_FG_BG = HeaderString
        ' The style text has its ", " separators removed, so Arial Bold Italic at 9 pt becomes
        ' "Arial,BoldItalic,9".
        HeaderString = Trim(Init.DefFont.Name) & "," & Trim(Replace(Init.DefFont.Style.ToString, ", ", "")) & "," & Trim(Init.DefFont.Size)
        MWDCObj.FONT = HeaderString
        ' IS_DEFAULT is stored as "Y" or "N", and the window's DefFlag is set to match.
        If ChkSetDef.Checked Then
            HeaderString = "Y"
            tmpfrmMW.DefFlag = True
        Else
            HeaderString = "N"
            tmpfrmMW.DefFlag = False
        End If
        MWDCObj.IS_DEFAULT = HeaderString
        If ChkBlnkLine.Checked Then
            HeaderString = "Y"
            tmpfrmMW.BlankLineFlag = True
        Else
            HeaderString = "N"
            tmpfrmMW.BlankLineFlag = False
        End If
        MWDCObj.BLANK_LINE_PRODUCT = HeaderString
        'Preparing Sort Column
        MWDCObj.SortStr1 = SortStr1
        MWDCObj.SortStr2 = SortStr2
        MWDCObj.SortStr3 = SortStr3
        MWDCObj.SortStr4 = SortStr4
        'MktWTCHGroup
        If ChkTouchLine.Checked = True Then
            'Take All Rows
            TouchSubStr = Trim("-1")
            'Visble Flag for All rows
            tmpfrmMW.TouchLineActFlag = True
            'Assign Filtered Series
            MWDCObj.SEL_SERIES = TouchSubStr
            ' In touchline mode SEL_SERIES is "-1", and a grid row is hidden only when the cells
            ' at MWDCColArr(9), (6) and (8) are all empty.
            For newrow = 0 To tmpfrmMW.MainGrid.Sheets(0).Rows.Count - 1
                If String.IsNullOrEmpty(tmpfrmMW.MainGrid.Sheets(0).Cells(newrow, Init.MWDCColArr(9).ColCurrIdx).Text) And String.IsNullOrEmpty(tmpfrmMW.MainGrid.Sheets(0).Cells(newrow, Init.MWDCColArr(6).ColCurrIdx).Text) And String.IsNullOrEmpty(tmpfrmMW.MainGrid.Sheets(0).Cells(newrow, Init.MWDCColArr(8).ColCurrIdx).Text) Then
                    tmpfrmMW.MainGrid.Sheets(0).Rows(newrow).Visible = False
                Else
                    tmpfrmMW.MainGrid.Sheets(0).Rows(newrow).Visible = True
                End If
            Next
        Else
            tmpfrmMW.TouchLineActFlag = False
            'Hiding Filterd Rows
            With tmpfrmMW.MainGrid.Sheets(0)
                For newrow = 0 To .Rows.Count - 1
                    ' The row's series value from the MWDCColArr(0) column is looked up in column
                    ' 2 of SeriesGrid. On a match, the checkbox in column 0 sets visibility; a row
                    ' with no match stays visible because ChkStr is reset to True for every row.
                    itemp = CInt(Val(.Cells(newrow, Init.MWDCColArr(0).ColCurrIdx).Text))
                    ChkStr = True
                    For sjj = 0 To SeriesGrid.Sheets(0).Rows.Count - 1
                        If itemp = Val(SeriesGrid.Sheets(0).Cells(sjj, 2).Value) Then
                            If CBool(SeriesGrid.Sheets(0).Cells(sjj, 0).Value) Then
                                ChkStr = True
                            Else
                                ChkStr = False
                                ' The series text is appended once for each hidden grid row, so a
                                ' series that several rows share appears several times.
                                SerStr = SerStr & SeriesGrid.Sheets(0).Cells(sjj, 1).Text & ","
                            End If
                            Exit For
                        End If
                    Next
                    .Rows(newrow).Visible = ChkStr
                Next
            End With

            ' This drops the trailing comma. When no row was hidden, SEL_SERIES is left unassigned
            ' in this branch.
            If Len(Trim(SerStr)) > 0 Then
                SerStr = Mid(SerStr, 1, Len(SerStr) - 1)
                TouchSubStr = Trim(SerStr)
                'Assign Filtered Series
                MWDCObj.SEL_SERIES = TouchSubStr
            End If
        End If
        'MWDCOL
        With tmpfrmMW
            With .MainGrid.Sheets(0)
                ColStr = ""
                ' Each ExpGrid row becomes its column-2 text plus "_1" if checked in column 0, or
                ' "_0" if not; for example, two rows give "X_1,Y_0" once the trailing comma is
                ' removed.
                For newrow = 0 To ExpGrid.Sheets(0).Rows.Count - 1
                    If ExpGrid.Sheets(0).Cells(newrow, 0).Value = False Then
                        ColStr = ColStr & ExpGrid.Sheets(0).Cells(newrow, 2).Text & "_0,"
                    Else
                        ColStr = ColStr & ExpGrid.Sheets(0).Cells(newrow, 2).Text & "_1,"
                    End If
                Next
            End With

        End With

        If Len(Trim(ColStr)) > 0 Then
            ColStr = Mid(ColStr, 1, Len(ColStr) - 1)
            SubStr = Trim(ColStr)
        End If
        ' SubStr is set only when ColStr is non-empty.
        MWDCObj.SEL_COLUMNS = SubStr
        'MWDCColor

        Dim k As Integer
        With ColorGrid.Sheets(0)
            ' Exactly 20 ColorGrid rows are read, and row k is paired with Init.MWDCColArr(k), so
            ' both must hold at least 20 entries in matching order. The odd, even, selected and
            ' header byte variables are reused here for the colors of cells 4, 7 and 10.
            For k = 0 To 19
                ODDRow_ForeC = .Cells(k, 4).ForeColor
                EvenRow_BackC = .Cells(k, 4).BackColor
                ODDRow_FG_r = ODDRow_ForeC.R
                ODDRow_FG_g = ODDRow_ForeC.G
                ODDRow_FG_b = ODDRow_ForeC.B
                EvenRow_BG_r = EvenRow_BackC.R
                EvenRow_BG_g = EvenRow_BackC.G
                EvenRow_BG_b = EvenRow_BackC.B
                SelRow_ForeC = .Cells(k, 7).ForeColor
                SelRow_BackC = .Cells(k, 7).BackColor
                SelRow_FG_r = SelRow_ForeC.R
                SelRow_FG_g = SelRow_ForeC.G
                SelRow_FG_b = SelRow_ForeC.B
                SelRow_BG_r = SelRow_BackC.R
                SelRow_BG_g = SelRow_BackC.G
                SelRow_BG_b = SelRow_BackC.B
                HeaderRowFG = .Cells(k, 10).ForeColor
                HeaderRowBG = .Cells(k, 10).BackColor
                HRFG_r = HeaderRowFG.R
                HRFG_g = HeaderRowFG.G
                HRFG_b = HeaderRowFG.B
                HRBG_r = HeaderRowBG.R
                HRBG_g = HeaderRowBG.G
                HRBG_b = HeaderRowBG.B
                ' Each column string is: col 0 text, col 1 text, the foreground RGB of cells 4, 7
                ' and 10, the background RGB of the same cells, the column width, and Y/N from col
                ' 11. For example: "a,b,255,0,0,0,0,0,0,0,0,255,255,255,255,255,255,0,0,0,80,Y".
                NrmStr = .Cells(k, 0).Text & ","
                NrmStr = NrmStr & .Cells(k, 1).Text & ","
                NrmStr = NrmStr & Trim(ODDRow_FG_r) & "," & Trim(ODDRow_FG_g) & "," & Trim(ODDRow_FG_b) & ","
                NrmStr = NrmStr & Trim(SelRow_FG_r) & "," & Trim(SelRow_FG_g) & "," & Trim(SelRow_FG_b) & ","
                NrmStr = NrmStr & Trim(HRFG_r) & "," & Trim(HRFG_g) & "," & Trim(HRFG_b) & ","
                NrmStr = NrmStr & Trim(EvenRow_BG_r) & "," & Trim(EvenRow_BG_g) & "," & Trim(EvenRow_BG_b) & ","
                NrmStr = NrmStr & Trim(SelRow_BG_r) & "," & Trim(SelRow_BG_g) & "," & Trim(SelRow_BG_b) & ","
                NrmStr = NrmStr & Trim(HRBG_r) & "," & Trim(HRBG_g) & "," & Trim(HRBG_b) & ","
                NrmStr = NrmStr + Trim(Init.MWDCColArr(k).ColWidth)
                NrmStr = NrmStr + "," + IIf(.Cells(k, 11).Value = True, "Y", "N")
                ' The string is stored under the column's name, so the name in MWDCColArr(k)
                ' decides which setting it fills.
                MWDCObj.SetVal(Init.MWDCColArr(k).ColName, NrmStr)
            Next
        End With

        ' A new profile is appended; the Else branch replaces an existing one.
        If ModiFlag = False Then
            GeneralObj.ReadSettings()
            ' When the new profile is the default, every stored profile is cleared to "N" first,
            ' and the change is written before the new entry is added.
            If MWDCObj.IS_DEFAULT = "Y" Then
                For i = 0 To GeneralObj.MWDCDet.Count - 1
                    CType(GeneralObj.MWDCDet(i), Utility.MWDCClass).IS_DEFAULT = "N"
                Next
            End If
            GeneralObj.WriteSettings()
            GeneralObj.AddElement(MWDCObj)
            ' This walks backward from Count-5 to 0, disposing the profile items and leaving the
            ' last four drop-down items in place. Going backward keeps each index valid as items
            ' drop out.
            For i = Start.ToolStripDropDownButtonDC.DropDownItems.Count - 5 To 0 Step -1
                mnuitem = Start.ToolStripDropDownButtonDC.DropDownItems.Item(i)
                mnuitem.Dispose()
            Next
            For i = 0 To GeneralObj.MWDCDet.Count - 1
                With Start
                    ' Profiles are inserted in settings order at index i. After i+1 inserts,
                    ' Count-5 equals i, so the inner loop scans exactly the items added so far.
                    .ToolStripDropDownButtonDC.DropDownItems.Insert(i, New ToolStripMenuItem(Trim(CType(GeneralObj.MWDCDet(i), Utility.MWDCClass).Name)))
                    If CType(GeneralObj.MWDCDet(i), Utility.MWDCClass).IS_DEFAULT = "Y" Then
                        For j As Integer = 0 To .ToolStripDropDownButtonDC.DropDownItems.Count - 5
                            mnuitem = .ToolStripDropDownButtonDC.DropDownItems.Item(j)
                            If Trim(CType(GeneralObj.MWDCDet(i), Utility.MWDCClass).Name) = mnuitem.Text Then
                                ' The default profile's item is shown in bold. This also
                                ' overwrites the TmpFont field, which is why it was read into
                                ' Init.DefFont at the start.
                                TmpFont = New Drawing.Font(mnuitem.Font.FontFamily, mnuitem.Font.Size, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
                                .ToolStripDropDownButtonDC.DropDownItems.Item(j).Font = TmpFont
                            End If
                        Next
                    End If
                End With
            Next
            ' Open windows are picked out by their full type name.
            For Each frm In Start.MdiChildren
                If frm.GetType.ToString = "SELDAREX.frmMarketwatchDC" Then
                    MrkProjName = frm.Text
                    ' The caption has the form set above, for example "Market Watch (DC)[ Main ]".
                    ' Dropping 18 leading characters and then the last 2 after trimming yields
                    ' "Main".
                    tmpMW = Trim(Microsoft.VisualBasic.Right(MrkProjName, Len(MrkProjName) - 18))
                    Pname = Trim(Microsoft.VisualBasic.Left(tmpMW, Len(tmpMW) - 2))
                    For i = Start.ToolStripDropDownButtonDC.DropDownItems.Count - 5 To 0 Step -1
                        mnuitem = Start.ToolStripDropDownButtonDC.DropDownItems.Item(i)
                        ' The profile item for each open window is shown checked.
                        If Pname = mnuitem.Text Then
                            mnuitem.Checked = True
                        End If
                    Next
                    If Pname = MWDCObj.Name Then
                        ' The method is called late-bound by its name, so renaming
                        ' SetMnuCheckSetDefMW fails only at run time. True goes to the window
                        ' whose profile name equals the saved one, and False goes to every other
                        ' open window.
                        CallByName(frm, "SetMnuCheckSetDefMW", CallType.Method, True)
                    Else
                        CallByName(frm, "SetMnuCheckSetDefMW", CallType.Method, False)
                    End If
                End If
            Next

            ' In save-as mode, a new default unchecks the "set as default" item on the window it
            ' was saved from. Otherwise the current window's item follows the checkbox.
            If SaveAS = True Then
                If ChkSetDef.Checked Then
                    ptmpfrmMW = CType(tmpfrmMW.SaveFrom, frmMarketwatchDC)
                    ptmpfrmMW.SetAsDefToolStripMnuItem.Checked = False
                End If
            Else
                If ChkSetDef.Checked Then
                    tmpfrmMW.SetAsDefToolStripMnuItem.Checked = True
                Else
                    tmpfrmMW.SetAsDefToolStripMnuItem.Checked = False
                End If
            End If

        Else
            GeneralObj.ReadSettings()
            If MWDCObj.IS_DEFAULT = "Y" Then
                For i = 0 To GeneralObj.MWDCDet.Count - 1
                    CType(GeneralObj.MWDCDet(i), Utility.MWDCClass).IS_DEFAULT = "N"
                Next
            End If
            GeneralObj.WriteSettings()
            ' SetElement replaces the stored profile instead of appending one; the menu rebuild
            ' below is the same as in the new-profile path.
            GeneralObj.SetElement(MWDCObj)
            For i = Start.ToolStripDropDownButtonDC.DropDownItems.Count - 5 To 0 Step -1
                mnuitem = Start.ToolStripDropDownButtonDC.DropDownItems.Item(i)
                mnuitem.Dispose()
            Next
            For i = 0 To GeneralObj.MWDCDet.Count - 1
                With Start
                    .ToolStripDropDownButtonDC.DropDownItems.Insert(i, New ToolStripMenuItem(Trim(CType(GeneralObj.MWDCDet(i), Utility.MWDCClass).Name)))


                    If CType(GeneralObj.MWDCDet(i), Utility.MWDCClass).IS_DEFAULT = "Y" Then
                        For j As Integer = 0 To .ToolStripDropDownButtonDC.DropDownItems.Count - 5
                            mnuitem = .ToolStripDropDownButtonDC.DropDownItems.Item(j)
                            If Trim(CType(GeneralObj.MWDCDet(i), Utility.MWDCClass).Name) = mnuitem.Text Then
                                TmpFont = New Drawing.Font(mnuitem.Font.FontFamily, mnuitem.Font.Size, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
                                .ToolStripDropDownButtonDC.DropDownItems.Item(j).Font = TmpFont
                            End If
                        Next
                    End If
                End With
            Next
            For Each frm In Start.MdiChildren
                ' This branch matches windows by the form's Name, not by its type name.
                If frm.Name = "frmMarketwatchDC" Then
                    MrkProjName = frm.Text
                    tmpMW = Trim(Microsoft.VisualBasic.Right(MrkProjName, Len(MrkProjName) - 18))
                    Pname = Trim(Microsoft.VisualBasic.Left(tmpMW, Len(tmpMW) - 2))
                    For i = Start.ToolStripDropDownButtonDC.DropDownItems.Count - 5 To 0 Step -1
                        mnuitem = Start.ToolStripDropDownButtonDC.DropDownItems.Item(i)
                        If Pname = mnuitem.Text Then
                            mnuitem.Checked = True
                        End If
                    Next
                    If Pname = MWDCObj.Name Then
                        CallByName(frm, "SetMnuCheckSetDefMW", CallType.Method, True)
                    Else
                        CallByName(frm, "SetMnuCheckSetDefMW", CallType.Method, False)
                    End If
                End If
            Next
            ' Bold marks the default profile, so when no remaining profile item is bold, none is
            ' default and SetNMCEDefault is called.
            For i = Start.ToolStripDropDownButtonDC.DropDownItems.Count - 5 To 0 Step -1
                mnuitem = Start.ToolStripDropDownButtonDC.DropDownItems.Item(i)
                If mnuitem.Font.Bold = True Then
                    DefaultExi = True
                End If
            Next
            If DefaultExi = False Then
                SetNMCEDefault()
            End If
            If ChkSetDef.Checked Then
                tmpfrmMW.SetAsDefToolStripMnuItem.Checked = True
            Else
                tmpfrmMW.SetAsDefToolStripMnuItem.Checked = False
            End If
        End If

    End Function

    ''' <summary>
    ''' The passed spread is changed in place: columns whose ExpGrid checkbox is unchecked are
    ''' removed before saving.
    ''' </summary>
    Public Function ExportGrid(ByVal tmpabc As FpSpread)

        'Process for Column Export
        Dim Option1 As Boolean
        Dim Option2 As Boolean
        Dim dialogfile As String
        Dim path As String, df As String
        Dim TmpStr As String
        Dim row, row1 As Integer        'Counter variable
        Dim elementName As String = "fpRoot"
        Dim rowName As String = "fpRow"
        ' Removing from the last row backward keeps the lower indices aligned with ExpGrid rows,
        ' whose index is taken as the column index.
        For row = ExpGrid.Sheets(0).Rows.Count - 1 To 0 Step -1
            If ExpGrid.Sheets(0).Cells(row, 0).Value = False Then
                tmpabc.Sheets(0).Columns.Remove(row, 1)
            End If
        Next


        ' Only the first flag that is set decides the format. A blank file name skips the save.
        If ExcelFlag = True Then
            dialogfile = ExportToExcelFile("Save Formatted Excel")
            If dialogfile <> "" Then tmpabc.SaveExcel(dialogfile)

        ElseIf ExcelWithHDFlag = True Then
            dialogfile = ExportToExcelFile("Save Formatted Excel")
            ' This variant saves the Excel file with FarPoint's NoFormulas flag.
            If dialogfile <> "" Then tmpabc.SaveExcel(dialogfile, FarPoint.Excel.ExcelSaveFlags.NoFormulas)

        ElseIf XMLFlag = True Then
            dialogfile = ExportToFile("Save Formatted XML")
            ' The XML uses "fpRoot" as the root element and "fpRow" for each row, with formatted
            ' output.
            If dialogfile <> "" Then fileXMLExport.ExportToXML(tmpabc.Sheets(0), dialogfile, elementName, rowName, fileXMLExport.Flags.Formatted)
        End If
        NewExpGrid.Refresh()
        Return ExportGrid
    End Function

    ''' <summary>
    ''' Returns the chosen path, or "" on cancel. The startup-folder default is returned only if OK
    ''' leaves FileName as Nothing.
    ''' </summary>
    Private Function ExportToFile(ByVal title As String) As String
        Dim dlg As New System.Windows.Forms.SaveFileDialog
        ' If the dialog is cancelled, an empty string is returned and nothing is exported.
        ExportToFile = System.Windows.Forms.Application.StartupPath + "\" + "test.xml"
        dlg.DefaultExt = "xml"
        dlg.CheckFileExists = False
        dlg.InitialDirectory = System.Windows.Forms.Application.StartupPath
        dlg.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
        dlg.Title = title
        If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            dlg.Dispose()
            Return ""
        End If
        If dlg.FileName <> Nothing Then
            ExportToFile = dlg.FileName
        End If
        dlg.Dispose()
    End Function    'ExportToFile

    ' **************************************************************************
    ' Function:    ExportToExcelFile(String title) as String
    ' Description: Shows a SaveFileDialog Box and returns the file name.
    '              The user can choose a new file name if desired.
    ' Arguments:   <title> = the window caption for the SaveFileDialog Box
    ' Returns:     <the new file name> 
    Private Function ExportToExcelFile(ByVal title As String) As String
        Dim dlg As New System.Windows.Forms.SaveFileDialog
        ' If the dialog is cancelled, an empty string is returned and nothing is exported.
        ExportToExcelFile = System.Windows.Forms.Application.StartupPath + "\" + "test.xls"
        dlg.DefaultExt = "xls"
        dlg.CheckFileExists = False
        dlg.InitialDirectory = System.Windows.Forms.Application.StartupPath
        dlg.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"
        dlg.Title = title
        If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            dlg.Dispose()
            Return ""
        End If
        If dlg.FileName <> Nothing Then
            ExportToExcelFile = dlg.FileName
        End If
        dlg.Dispose()
    End Function    'ExportToExcelFile

End Class
