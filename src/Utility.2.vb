' Support routines for the market watch screens: they load saved watch names into dropdown menus
' on Start, decode binary reply buffers for spot prices and asset views into module-level arrays,
' and build market watch rows from series and product arrays. AssetViewArr, MWArr and MWDCArr
' leave index 0 unused and fill from index 1. FillClosePrice writes into MWArr by position, so
' FillMktWatchArr has to have filled MWArr first. Reply decoding reads little-endian numbers with
' GetNumberLE and fixed-width text cut with GetZTString or GetTrimmedStr, then derives display
' strings and a SPOTPRICE.TXT snapshot.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread

Partial Module Utility
    ''' <summary>
    ''' When MWConfig.xml exists under PathStr, reads watch definitions through ReadSettings and
    ''' inserts each name into Start's ToolStripDropDownButton1 at position i, so the saved names
    ''' sit in file order ahead of items already on the menu. A definition with IS_DEFAULT "Y" has
    ''' its matching menu item redrawn bold in the same font family and size. When the file is
    ''' missing, no items are added and CreateIsDefXMLFile is called instead.
    ''' </summary>
    Public Function AddMenuItem()

        Dim i As Integer
        Dim Obj As New MWClass
        Dim now As Date
        Dim XMLObj As New MarketWatchSettings
        Dim ConfigFile As String
        Dim Ret As String

        ConfigFile = PathStr & "\MWConfig.xml"
        If My.Computer.FileSystem.FileExists(ConfigFile) Then
            XMLObj.ReadSettings()
            For i = 0 To XMLObj.MWDet.Count - 1
                With Start
                    .ToolStripDropDownButton1.DropDownItems.Insert(i, New ToolStripMenuItem(Trim(CType(XMLObj.MWDet.Item(i), MWClass).Name)))
                    If CType(XMLObj.MWDet.Item(i), MWClass).IS_DEFAULT = CChar("Y") Then
                        ' The scan covers indices 0 to Count-5, so the last four dropdown entries
                        ' are never checked; with 7 entries it looks at indices 0 to 2. Every
                        ' scanned entry whose text equals the trimmed name is bolded, not only the
                        ' first.
                        For i1 As Integer = 0 To (.ToolStripDropDownButton1.DropDownItems.Count - 5)
                            Dim tsDrop As ToolStripMenuItem
                            tsDrop = CType(.ToolStripDropDownButton1.DropDownItems(i1), ToolStripMenuItem)
                            If Trim(CType(XMLObj.MWDet.Item(i), MWClass).Name) = (tsDrop).Text Then
                                Dim ts2 As New Font(tsDrop.Font.FontFamily, tsDrop.Font.Size, FontStyle.Bold, GraphicsUnit.Point)
                                .ToolStripDropDownButton1.DropDownItems(i1).Font = ts2
                            End If
                        Next i1
                    End If
                End With
            Next i
        Else
            'Creating MWConfig.xml file if not exist.
            CreateIsDefXMLFile()
        End If

    End Function

    ''' <summary>
    ''' Works like AddMenuItem for ToolStripDropDownButtonDC, using MWDCConfig.xml and
    ''' MarketWatchDCSettings. Unlike AddMenuItem, a missing file leaves the menu unchanged and
    ''' nothing is created.
    ''' </summary>
    Public Function AddMenuItemDC()

        Dim i As Integer
        Dim Obj As New MWDCClass
        Dim now As Date
        Dim XMLObj As New MarketWatchDCSettings
        Dim ConfigFile As String
        Dim Ret As String

        ConfigFile = PathStr & "\MWDCConfig.xml"
        If My.Computer.FileSystem.FileExists(ConfigFile) Then
            XMLObj.ReadSettings()
            For i = 0 To XMLObj.MWDCDet.Count - 1
                With Start
                    .ToolStripDropDownButtonDC.DropDownItems.Insert(i, New ToolStripMenuItem(Trim(CType(XMLObj.MWDCDet.Item(i), MWDCClass).Name)))
                    If CType(XMLObj.MWDCDet.Item(i), MWDCClass).IS_DEFAULT = CChar("Y") Then
                        ' Same range rule: the final four entries of the DC dropdown are left out
                        ' of the default-name scan.
                        For i1 As Integer = 0 To (.ToolStripDropDownButtonDC.DropDownItems.Count - 5)
                            Dim tsDrop As ToolStripMenuItem
                            tsDrop = CType(.ToolStripDropDownButtonDC.DropDownItems(i1), ToolStripMenuItem)
                            If Trim(CType(XMLObj.MWDCDet.Item(i), MWDCClass).Name) = (tsDrop).Text Then
                                Dim ts2 As New Font(tsDrop.Font.FontFamily, tsDrop.Font.Size, FontStyle.Bold, GraphicsUnit.Point)
                                .ToolStripDropDownButtonDC.DropDownItems(i1).Font = ts2
                            End If
                        Next i1
                    End If
                End With
            Next i
        Else
        End If

    End Function

    ''' <summary>
    ''' Names 13 fixed keys in INIFileFldArr slots 0 to 12, then one slot per MWColArr column from
    ''' slot 13 on. INIFileFldArr therefore needs at least 13 + UBound(MWColArr) + 1 elements. After
    ''' that, Client\MW3.Ini under the startup path is read line by line and each line is written to
    ''' the console.
    ''' </summary>
    Public Function ReadIniFile()
        INIFileFldArr(0).FldName = "[MW3]"
        INIFileFldArr(1).FldName = "NAME"
        INIFileFldArr(2).FldName = "FROZENCOLS"
        INIFileFldArr(3).FldName = "ZOOMLEVEL"
        INIFileFldArr(4).FldName = "HEAD_ROW_FG_BG"
        INIFileFldArr(5).FldName = "NOR_ROW_FG_BG_ODD"
        INIFileFldArr(6).FldName = "NOR_ROW_FG_BG_EVEN"
        INIFileFldArr(7).FldName = "SEL_ROW_FG_BG"
        INIFileFldArr(8).FldName = "FONT"
        INIFileFldArr(9).FldName = "IS_DEFAULT"
        INIFileFldArr(10).FldName = "BLANK_LINE_PRODUCT"
        INIFileFldArr(11).FldName = "SEL_SERIES"
        INIFileFldArr(12).FldName = "SEL_COLUMNS"

        Dim I As Integer
        Dim Cnt As Integer = 13

        ' Example: with MWColArr bounds 0 to 4, the column names land in slots 13 to 17.
        For I = 0 To UBound(MWColArr)
            INIFileFldArr(Cnt + I).FldName = MWColArr(I).ColName
        Next

        Dim objReader As New System.IO.StreamReader(System.Windows.Forms.Application.StartupPath.ToString + "\Client\MW3.Ini")
        Dim sLine As String = ""

        ' ReadLine returns Nothing at end of file; the Nothing check keeps that final value from
        ' being printed before the loop ends.
        Do
            sLine = objReader.ReadLine()
            If Not sLine Is Nothing Then
                Console.WriteLine(sLine)
            End If
        Loop Until sLine Is Nothing
        objReader.Close()
    End Function

    ''' <summary>
    ''' Maps a numeric session id to its display label. Any id not listed, such as 8, returns the
    ''' empty string set first.
    ''' </summary>
    Public Function GetSession(ByVal PassSessionId As Integer) As String
        GetSession = ""
        Select Case PassSessionId
            Case 0
                GetSession = "N/A"
            Case 1
                GetSession = "BoD"
            Case 2
                GetSession = "Login"
            Case 3
                GetSession = "Trading"
            Case 4
                GetSession = "CCM"
            Case 5
                GetSession = "Pos. Xfer"
            Case 6
                GetSession = "Post Trading"
            Case 7
                GetSession = "EoD"
            Case 99
                GetSession = "Break"
        End Select
    End Function

    ''' <summary>
    ''' Returns the number at the start of the chosen master file under PathStr. The text before the
    ''' first carriage return goes through Val, so "125" followed by CR LF gives 125. Returns -1
    ''' when the file is absent and stays 0 when the text holds no carriage return.
    ''' </summary>
    Public Function GetMasterVersion(ByVal MasterName As eMastName) As Integer
        Dim Cnt As Integer
        Dim Str As String
        Dim FileName As String

        GetMasterVersion = 0
        If MasterName = eMastName.Series Then FileName = "series.mas"
        If MasterName = eMastName.Product Then FileName = "product.mas"
        If MasterName = eMastName.InstClient Then FileName = "inst.mas"

        If Not My.Computer.FileSystem.FileExists(PathStr & "\" & FileName) Then
            GetMasterVersion = -1
            Exit Function
        End If

        Str = My.Computer.FileSystem.ReadAllText(PathStr & "\" & FileName)
        For Cnt = 1 To Str.Length
            If Asc(Mid(Str, Cnt, 1)) = 13 Then
                GetMasterVersion = Val(Mid(Str, 1, Cnt - 1))
                Exit Function
            End If
        Next Cnt
    End Function

    ''' <summary>
    ''' Decodes a spot price reply in which the record count is a 4-byte little-endian value at byte
    ''' 12 and 44-byte records start at byte 20. Matched SpotPriceArr entries get a price, a trend,
    ''' a display string and a colour. Afterwards every entry, matched or not, is written to
    ''' SPOTPRICE.TXT, replacing the file.
    ''' </summary>
    Public Sub UpdateSpotPriceArr(ByVal ReplyArr As Object)
        Dim Cnt As Integer
        Dim Cnt1 As Integer
        Dim Cnt2 As Integer
        Dim Location As String

        Dim Offset As Integer = 460
        Dim NoOfAsset As Integer
        Dim StrData As String
        Dim AssetIndex As Integer
        NoOfAsset = GetNumberLE(ReplyArr, 12, 4)
        Offset = 20
        For Cnt1 = 1 To NoOfAsset
            ' Record layout from Offset: price at +0 (4 bytes), trend at +4 (1 byte), location at
            ' +5 (31 bytes) and asset name at +36 (8 bytes). GetZTString cuts both text fields at
            ' the first NUL and drops spaces before matching.
            StrData = System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + 36, 8) ' Asset Name
            AssetIndex = FindAssetInSpotArr(GetZTString(StrData), GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + 5, 31)))
            If AssetIndex >= 0 Then
                ' Price arrives in hundredths, so a raw 12345 becomes 123.45.
                SpotPriceArr(AssetIndex).Price = GetNumberLE(ReplyArr, Offset + 0, 4) / 100
                SpotPriceArr(AssetIndex).Trend = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + 4, 1))

                ' The display string is name, trend arrow, location and price. A "U" trend gives
                ' "name ▲ location 123.45" in green, "D" gives ▼ in red, and any other value gives
                ' ◄► in blue.
                SpotPriceArr(AssetIndex).DispStr = SpotPriceArr(AssetIndex).AssetName.Trim & " "
                If SpotPriceArr(AssetIndex).Trend.Trim = "D" Then
                    SpotPriceArr(AssetIndex).DispStr += "▼ "
                    SpotPriceArr(AssetIndex).DispColor = Color.Red
                ElseIf SpotPriceArr(AssetIndex).Trend.Trim = "U" Then
                    SpotPriceArr(AssetIndex).DispStr += "▲ "
                    SpotPriceArr(AssetIndex).DispColor = Color.Green
                Else
                    SpotPriceArr(AssetIndex).DispStr += "◄► "
                    SpotPriceArr(AssetIndex).DispColor = Color.Blue
                End If

                SpotPriceArr(AssetIndex).DispStr += SpotPriceArr(AssetIndex).Location.Trim & " "
                SpotPriceArr(AssetIndex).DispStr += Format(SpotPriceArr(AssetIndex).Price, "####0.00")
            End If

            ' Each record advances 44 bytes, and 20 more bytes are skipped after every tenth
            ' record. Record 10 starts at 20 + 9*44 = 416, and record 11 at 416 + 44 + 20 = 480.
            Offset = Offset + 44
            If (Cnt1 Mod 10) = 0 Then Offset = Offset + 20
        Next

        StrData = ""
        ' Writes one CRLF-ended line per entry: name|location|today as
        ' dd/MM/yyyy|GetCorrTime()|price in hundredths|trend. A price of 123.45 is written back as
        ' 12345.
        For Cnt = 0 To SpotPriceArr.GetLength(0) - 1
            StrData = StrData & SpotPriceArr(Cnt).AssetName & "|"
            StrData = StrData & SpotPriceArr(Cnt).Location & "|"
            StrData = StrData & Format(Now.Date, "dd/MM/yyyy") & "|"
            StrData = StrData & GetCorrTime() & "|"
            StrData = StrData & (SpotPriceArr(Cnt).Price * 100).ToString.Trim & "|"
            StrData = StrData & SpotPriceArr(Cnt).Trend & vbCrLf
        Next
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & "SPOTPRICE.TXT", StrData, False)
    End Sub

    ''' <summary>
    ''' Returns the first SpotPriceArr index whose trimmed asset name equals the trimmed AssetName
    ''' and whose trimmed location is a prefix of Location, or -1 if none matches. A stored "ABC"
    ''' matches an incoming "ABCDEF", and an empty stored location matches any incoming location.
    ''' </summary>
    Public Function FindAssetInSpotArr(ByVal AssetName As String, ByVal Location As String) As Integer
        Dim Cnt As Integer

        FindAssetInSpotArr = -1
        For Cnt = 0 To SpotPriceArr.GetLength(0) - 1
            If SpotPriceArr(Cnt).AssetName.Trim.Equals(AssetName.Trim) And SpotPriceArr(Cnt).Location.Trim.Equals(Mid(Location, 1, SpotPriceArr(Cnt).Location.Trim.Length)) Then
                FindAssetInSpotArr = Cnt
                Exit Function
            End If
        Next Cnt
    End Function

    ''' <summary>
    ''' Linear scan that returns the AssetCode of the first ProdArr row with this AssetId, or ""
    ''' when no row matches.
    ''' </summary>
    Public Function GetAssetCdInProdArr(ByVal AssetId As Integer) As String
        Dim Cnt As Integer

        GetAssetCdInProdArr = ""
        For Cnt = 0 To ProdArr.GetLength(0) - 1
            If ProdArr(Cnt).AssetId = AssetId Then
                GetAssetCdInProdArr = ProdArr(Cnt).AssetCode
                Exit Function
            End If
        Next Cnt
    End Function

    ''' <summary>
    ''' Keeps only characters with codes above 32, which drops spaces and control characters, and
    ''' stops at the first NUL. "AB C" followed by NUL and "XY" yields "ABC". Null or empty input
    ''' returns "".
    ''' </summary>
    Public Function GetZTString(ByRef PassStr As String) As String
        Dim Cnt As Integer

        GetZTString = ""

        If Not String.IsNullOrEmpty(PassStr) Then
            For Cnt = 0 To PassStr.Length - 1
                If Asc(PassStr.Chars(Cnt)) > 32 Then
                    GetZTString = GetZTString & PassStr.Substring(Cnt, 1)
                Else
                    If Asc(PassStr.Chars(Cnt)) = 0 Then Exit For
                End If
            Next Cnt
        End If
    End Function

    ''' <summary>
    ''' Same as GetZTString except that code 32 is kept, so the same input yields "AB C". Control
    ''' characters below 32 are still dropped.
    ''' </summary>
    Public Function GetZTString32(ByRef PassStr As String) As String
        Dim Cnt As Integer

        GetZTString32 = ""
        If Not String.IsNullOrEmpty(PassStr) Then
            For Cnt = 0 To PassStr.Length - 1
                If Asc(PassStr.Chars(Cnt)) >= 32 Then
                    GetZTString32 = GetZTString32 & PassStr.Substring(Cnt, 1)
                Else
                    If Asc(PassStr.Chars(Cnt)) = 0 Then Exit For
                End If
            Next Cnt
        End If

    End Function

    ''' <summary>
    ''' Merges a binary asset view reply into AssetViewArr, keeping index 0 unused. A Nothing or
    ''' empty array grows to two slots and the first record goes to index 1; later records are found
    ''' with FindAssetId or appended. MsgId 1714 fills VaR and volatility fields. MsgId 1716 fills
    ''' AssetValue and, once DLCompleteFlag is set, copies it to MWArr. Other ids are ignored.
    ''' </summary>
    Public Sub UpdateAssetViewArr(ByRef ByteArr() As Byte, ByVal MsgId As Integer)
        Dim AssetId As Integer
        Dim Cnt As Integer
        Dim AssetIndex As Integer
        Dim AssetViewArrSize As Integer
        Dim TotalAsset As Integer
        Dim MultiDisc As Integer
        Dim Offset As Integer

        If MsgId = 1714 Then                    ' Bespoke Asset View
            ' GetLength on a Nothing array throws NullReferenceException, which here means no
            ' assets are stored yet.
            Try
                AssetViewArrSize = AssetViewArr.GetLength(0)
            Catch ex As NullReferenceException
                AssetViewArrSize = 0
            End Try

            ' The record count comes from the buffer length: n = Int(length/504), then count =
            ' (length - 24n)/32. A 1008-byte buffer gives n = 2 and (1008 - 48)/32 = 30. A single
            ' 504-byte block gives 15, and at 15 or fewer the 2-byte count at byte 12 is used
            ' instead.
            TotalAsset = Int(ByteArr.GetLength(0) / 504)
            TotalAsset = (ByteArr.GetLength(0) - (TotalAsset * 24)) / 32
            If TotalAsset <= 15 Then
                TotalAsset = GetNumberLE(ByteArr, 12, 2)
            End If

            For Cnt = 1 To TotalAsset
                ' Records are 32 bytes, 15 to each 504-byte block. Record 16 has MultiDisc 1 and
                ' Offset 504, and record 17 has Offset 536. Fields are read from Offset + 16
                ' onward.
                MultiDisc = Int((Cnt - 1) / 15)
                Offset = ((MultiDisc * 504) + ((Cnt - (MultiDisc * 15)) - 1) * 32)
                AssetId = GetNumberLE(ByteArr, Offset + 16, 4)
                If AssetViewArrSize > 0 Then
                    AssetIndex = FindAssetId(AssetId)
                Else
                    ReDim Preserve AssetViewArr(1)
                    AssetIndex = 1
                End If

                If AssetIndex < 0 Then
                    ' ReDim Preserve with the current length as upper bound adds exactly one slot,
                    ' so the new asset lands at the old length.
                    ReDim Preserve AssetViewArr(AssetViewArr.GetLength(0))
                    AssetIndex = AssetViewArr.GetLength(0) - 1
                End If
                AssetViewArr(AssetIndex).AssetId = AssetId
                AssetViewArr(AssetIndex).CurrVaRPerc = GetNumberLE(ByteArr, Offset + 20, 4)
                AssetViewArr(AssetIndex).DayHighVaRPerc = GetNumberLE(ByteArr, Offset + 24, 4)
                AssetViewArr(AssetIndex).DayLowVaRPerc = GetNumberLE(ByteArr, Offset + 28, 4)
                AssetViewArr(AssetIndex).DayVol = GetNumberLE(ByteArr, Offset + 32, 4)
                AssetViewArr(AssetIndex).AnnVol = GetNumberLE(ByteArr, Offset + 36, 4)
                AssetViewArr(AssetIndex).AssetCode = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ByteArr, Offset + 40, 8))
                ' Refreshing the size lets later records in the same reply go through FindAssetId
                ' instead of resizing the array again.
                AssetViewArrSize = AssetViewArr.GetLength(0)
            Next Cnt
        ElseIf MsgId = 1716 Then                ' Series List
            Try
                AssetViewArrSize = AssetViewArr.GetLength(0)
            Catch ex As NullReferenceException
                AssetViewArrSize = 0
            End Try

            ' Same sizing for 512-byte blocks holding 31 records of 16 bytes. 1024 bytes gives n =
            ' 2 and (1024 - 32)/16 = 62, and 31 or fewer falls back to the 4-byte count at byte
            ' 12.
            TotalAsset = Int(ByteArr.GetLength(0) / 512)
            TotalAsset = (ByteArr.GetLength(0) - (TotalAsset * 16)) / 16
            If TotalAsset <= 31 Then
                TotalAsset = GetNumberLE(ByteArr, 12, 4)
            End If

            For Cnt = 1 To TotalAsset
                MultiDisc = Int((Cnt - 1) / 31)
                ' Record 32 starts at 512 (MultiDisc 1) and record 33 at 528.
                Offset = ((MultiDisc * 512) + ((Cnt - (MultiDisc * 31)) - 1) * 16)
                AssetId = GetNumberLE(ByteArr, Offset + 16, 4)
                If AssetViewArrSize > 0 Then
                    AssetIndex = FindAssetId(AssetId)
                Else
                    ReDim Preserve AssetViewArr(1)
                    AssetIndex = 1
                End If

                If AssetIndex < 0 Then
                    ReDim Preserve AssetViewArr(AssetViewArr.GetLength(0))
                    AssetIndex = AssetViewArr.GetLength(0) - 1
                End If
                AssetViewArr(AssetIndex).AssetId = AssetId
                AssetViewArr(AssetIndex).AssetValue = GetNumberLE(ByteArr, Offset + 20, 4)
                AssetViewArr(AssetIndex).AssetCode = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ByteArr, Offset + 24, 8))

                ' AssetValue is copied to every MWArr row with the same AssetId. Until
                ' DLCompleteFlag is set, the value is held only in AssetViewArr.
                If DLCompleteFlag Then
                    If Not MWArr Is Nothing Then
                        For ind1 As Integer = 0 To (MWArr.Length - 1)
                            If MWArr(ind1).AssetId = AssetViewArr(AssetIndex).AssetId Then
                                MWArr(ind1).AssetValue = AssetViewArr(AssetIndex).AssetValue
                            End If
                        Next ind1
                    End If
                End If

                AssetViewArrSize = AssetViewArr.GetLength(0)
            Next Cnt
        End If
    End Sub

    ''' <summary>
    ''' Scans AssetViewArr from index 1, so slot 0 never matches. Returns the first index holding
    ''' this AssetId, or -1.
    ''' </summary>
    Public Function FindAssetId(ByVal PassAssetId As Integer) As Integer
        Dim Cnt As Integer

        FindAssetId = -1
        For Cnt = 1 To AssetViewArr.GetLength(0) - 1
            If AssetViewArr(Cnt).AssetId = PassAssetId Then
                FindAssetId = Cnt
                Exit Function
            End If
        Next Cnt
    End Function

    Public Function UpdateAssetCloseInMWArr()

    End Function

    ''' <summary>
    ''' Rebuilds MWArr with one row per SeriesArr row at the same index from 1, copying series
    ''' fields and giving each row a BBOArr with slots 0 to 4. When EnableSpreadFlag is set, each
    ''' series of type "S" is appended to SpreadSeriesArr from index 0, with its near and far legs
    ''' resolved to MWArr positions.
    ''' </summary>
    Public Sub FillMktWatchArr()
        Dim SeriesCnt As Integer
        Dim i As Integer
        Dim Ind1 As Integer
        Dim Ind2 As Integer

        i = 0
        For SeriesCnt = 1 To SeriesArr.GetLength(0) - 1
            ' Growing MWArr by ReDim Preserve on each pass keeps its upper bound equal to
            ' SeriesCnt, so MWArr(k) describes SeriesArr(k).
            ReDim Preserve MWArr(SeriesCnt)
            MWArr(SeriesCnt).SeriesType = SeriesArr(SeriesCnt).SeriesType
            MWArr(SeriesCnt).SeriesCode = SeriesArr(SeriesCnt).SeriesCode
            MWArr(SeriesCnt).SeriesId = SeriesArr(SeriesCnt).SeriesId
            MWArr(SeriesCnt).ProdCode = SeriesArr(SeriesCnt).ProdCode
            MWArr(SeriesCnt).ProdId = SeriesArr(SeriesCnt).ProdId
            MWArr(SeriesCnt).MarketLot = SeriesArr(SeriesCnt).MarketLot
            MWArr(SeriesCnt).ProdType = SeriesArr(SeriesCnt).ProdType
            MWArr(SeriesCnt).Maturity = SeriesArr(SeriesCnt).ContractMonth
            ' Asset code, PQF and trading unit are found through GetProductIdfromSeriesId, while
            ' tick size uses the ProdId on the SeriesArr row.
            MWArr(SeriesCnt).AssetCode = GetAssetCode(GetProductIdfromSeriesId(SeriesArr(SeriesCnt).SeriesId))
            MWArr(SeriesCnt).AssetId = SeriesArr(SeriesCnt).AssetId
            MWArr(SeriesCnt).SeriesName = SeriesArr(SeriesCnt).SeriesName
            MWArr(SeriesCnt).PQF = GetProductPQF(GetProductIdfromSeriesId(SeriesArr(SeriesCnt).SeriesId))
            MWArr(SeriesCnt).TradingUnit = GetProductTU(GetProductIdfromSeriesId(SeriesArr(SeriesCnt).SeriesId))
            MWArr(SeriesCnt).Multiplier = SeriesArr(SeriesCnt).Multiplier
            MWArr(SeriesCnt).TickSize = GetProductTS(SeriesArr(SeriesCnt).ProdId)
            MWArr(SeriesCnt).SeriesStartDate = SeriesArr(SeriesCnt).SeriesStartDate
            MWArr(SeriesCnt).SeriesExpDate = SeriesArr(SeriesCnt).SeriesExpDate
            MWArr(SeriesCnt).LastTrdTime = "00:00:00"

            ReDim MWArr(SeriesCnt).BBOArr(4)
        Next SeriesCnt

        If EnableSpreadFlag Then

            For SeriesCnt = 1 To SeriesArr.GetLength(0) - 1
                If SeriesArr(SeriesCnt).SeriesType = "S" Then
                    ' i counts only spread series, so SpreadSeriesArr stays dense even when spread
                    ' rows are scattered through SeriesArr.
                    ReDim Preserve SpreadSeriesArr(i)

                    SpreadSeriesArr(i).SeriesId = SeriesArr(SeriesCnt).SeriesId
                    SpreadSeriesArr(i).SeriesCode = SeriesArr(SeriesCnt).SeriesCode

                    'Near(Buy) Month
                    SpreadSeriesArr(i).NrMthSeriesId = SeriesArr(SeriesCnt).NearSeriesId

                    ' NrMthSeriesIdx becomes the first MWArr index whose SeriesId equals the near
                    ' leg, or -1 when that leg is not in MWArr. The tick size is copied only when
                    ' the leg is found.
                    Ind1 = -1
                    For Ind2 = 0 To MWArr.Length - 1
                        If MWArr(Ind2).SeriesId = SpreadSeriesArr(i).NrMthSeriesId Then
                            Ind1 = Ind2
                            Exit For
                        End If
                    Next Ind2
                    SpreadSeriesArr(i).NrMthSeriesIdx = Ind1

                    If Ind1 >= 0 Then SpreadSeriesArr(i).NrMthSeriesTickSize = MWArr(Ind1).TickSize

                    ' Each spread gets arrays with slots 0 to 4 for its near leg, its far leg and
                    ' its spread prices.
                    ReDim SpreadSeriesArr(i).NrMthSeriesArr(4)

                    'Far(Sell) Month
                    SpreadSeriesArr(i).FrMthSeriesId = SeriesArr(SeriesCnt).FarSeriesId

                    ' The far leg is resolved the same way into FrMthSeriesIdx, which is -1 when
                    ' the leg is absent.
                    Ind1 = -1
                    For Ind2 = 0 To MWArr.Length - 1
                        If MWArr(Ind2).SeriesId = SpreadSeriesArr(i).FrMthSeriesId Then
                            Ind1 = Ind2
                            Exit For
                        End If
                    Next Ind2
                    SpreadSeriesArr(i).FrMthSeriesIdx = Ind1

                    If Ind1 >= 0 Then SpreadSeriesArr(i).FrMthSeriesTickSize = MWArr(Ind1).TickSize
                    ReDim SpreadSeriesArr(i).FrMthSeriesArr(4)
                    ReDim SpreadSeriesArr(i).SpreadPriceArr(4)
                    i = i + 1
                End If
            Next SeriesCnt
        End If

    End Sub

    ''' <summary>
    ''' Builds MWDCArr from SeriesDCArr the same way FillMktWatchArr builds MWArr, index for index
    ''' from 1. Product data comes from ProdArr(PInd) via FindProductArrIndex, so each series'
    ''' ProdId has to be present in ProdArr. No spread rows are built here.
    ''' </summary>
    Public Sub FillMktWatchDCArr()
        Dim SeriesCnt As Integer
        Dim i As Integer = 0
        Dim SeriesId As Integer
        Dim ProdId As Integer
        Dim PInd As Integer

        For SeriesCnt = 1 To SeriesDCArr.GetLength(0) - 1

            ReDim Preserve MWDCArr(SeriesCnt)
            SeriesId = SeriesDCArr(SeriesCnt).SeriesId
            ProdId = SeriesDCArr(SeriesCnt).ProdId
            PInd = FindProductArrIndex(ProdId)

            MWDCArr(SeriesCnt).SeriesType = SeriesDCArr(SeriesCnt).SeriesType
            MWDCArr(SeriesCnt).SeriesCode = SeriesDCArr(SeriesCnt).SeriesCode
            MWDCArr(SeriesCnt).SeriesId = SeriesDCArr(SeriesCnt).SeriesId
            MWDCArr(SeriesCnt).ProdCode = SeriesDCArr(SeriesCnt).ProdCode
            MWDCArr(SeriesCnt).ProdId = SeriesDCArr(SeriesCnt).ProdId
            MWDCArr(SeriesCnt).MarketLot = SeriesDCArr(SeriesCnt).MarketLot
            MWDCArr(SeriesCnt).ProdType = SeriesDCArr(SeriesCnt).ProdType
            MWDCArr(SeriesCnt).Maturity = SeriesDCArr(SeriesCnt).ContractMonth
            MWDCArr(SeriesCnt).AssetCode = GetAssetCode(ProdArr(PInd).ProdId)
            MWDCArr(SeriesCnt).AssetId = SeriesDCArr(SeriesCnt).AssetId
            MWDCArr(SeriesCnt).SeriesName = SeriesDCArr(SeriesCnt).SeriesName
            MWDCArr(SeriesCnt).PQF = GetProductPQF(ProdArr(PInd).ProdId)
            MWDCArr(SeriesCnt).TradingUnit = GetProductTU(ProdArr(PInd).ProdId)
            MWDCArr(SeriesCnt).Multiplier = SeriesDCArr(SeriesCnt).Multiplier
            MWDCArr(SeriesCnt).TickSize = GetProductTS(ProdArr(PInd).ProdId)
            MWDCArr(SeriesCnt).SeriesStartDate = SeriesDCArr(SeriesCnt).SeriesStartDate
            MWDCArr(SeriesCnt).SeriesExpDate = SeriesDCArr(SeriesCnt).SeriesExpDate
            MWDCArr(SeriesCnt).LastTrdTime = "00:00:00"

            ReDim MWDCArr(SeriesCnt).BBOArr(4)

        Next SeriesCnt
    End Sub

    ''' <summary>
    ''' If CLOSEPRICE.TXT exists under PathStr, all of its lines are read and the file is closed
    ''' before parsing. Each line is split on "|". Field 0 goes to FindSeriesId, whose result is
    ''' used as the MWArr index, and a negative result skips the line. Otherwise field 2 times 100
    ''' becomes ClosePrice, so a line ending "|12.5" stores 1250.
    ''' </summary>
    Public Sub FillClosePrice()
        Dim FileName As String
        Dim sr As System.IO.StreamReader
        Dim line As String
        Dim arrText As New ArrayList
        Dim SplitArr() As String
        Dim Cnt As Integer
        Dim Cnt1 As Integer
        Dim Ind As Integer

        FileName = PathStr & "\CLOSEPRICE.TXT"
        If My.Computer.FileSystem.FileExists(FileName) Then
            sr = New System.IO.StreamReader(FileName)
            line = sr.ReadLine()

            Do While Not (line Is Nothing)
                Cnt += 1
                arrText.Add(line)

                line = sr.ReadLine()
            Loop
            sr.Close()

            For Cnt1 = 0 To arrText.Count - 1
                line = arrText(Cnt1)
                SplitArr = line.Split("|")
                Ind = FindSeriesId(SplitArr(0))
                If Ind < 0 Then Continue For

                MWArr(Ind).ClosePrice = Val(SplitArr(2) * 100)
            Next Cnt1
        End If
    End Sub
End Module
