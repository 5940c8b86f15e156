' Helper routines for a trading client. The lookups scan the shared SeriesArr, SeriesDCArr and
' ProdArr arrays by id. Other helpers pack integers into byte arrays in either byte order, turn
' raw byte-coded date and time fields into "DD-MM-YYYY HH:MM:SS" text (adjusted by the shared
' TCorrection offset), and map status, order-type and return-reason codes to labels. The rest set
' up Spread grids and pick folder and file names. The methods do not call each other, except that
' GetTimeStr calls GetNewTime, and several lines rely on Option Strict Off for implicit
' conversions such as Double to Byte or text times a number.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports SELDAREX.Init

Partial Module Utility
    ''' <summary>
    ''' Scans SearchStr from position i, counting "|" separators, and returns the text between
    ''' separator TokenNo-1 and separator TokenNo. For "A|B|C" with i=1 and TokenNo=2 it returns
    ''' "B". Text after the last "|" is never returned, so TokenNo=3 on that string gives "".
    ''' </summary>
    Private Function GetToken(ByVal i As Integer, ByVal TokenNo As Integer, ByVal SearchStr As String) As String
        Dim j As Integer
        Dim token As String
        Dim curToken As String
        Dim tokenCnt As Integer
        curToken = ""
        token = ""
        tokenCnt = 0
        For j = i To Len(SearchStr)
            ' Each separator closes the current token; curToken is cleared only when this is not
            ' the wanted one, so on Exit For it still holds the answer.
            If Mid(SearchStr, j, 1) = "|" Then
                tokenCnt = tokenCnt + 1
                If tokenCnt = TokenNo Then Exit For
                curToken = ""
            Else
                curToken = curToken & Mid(SearchStr, j, 1)
            End If
        Next
        ' If the loop ran out before reaching TokenNo separators, the result is "".
        If tokenCnt = TokenNo Then token = curToken
        If Not (tokenCnt = TokenNo) Then
            GetToken = ""
        Else
            GetToken = token
        End If
    End Function
    ''' <summary>
    ''' Same scan as GetToken, but a carriage return (Chr(13)) also ends a token, so "A|B" &amp;
    ''' Chr(13) &amp; "C" splits into A, B and then C only if C is followed by another separator.
    ''' </summary>
    Private Function GetToken13(ByVal i As Integer, ByVal TokenNo As Integer, ByVal SearchStr As String) As String
        Dim j As Integer
        Dim token As String
        Dim curToken As String
        Dim tokenCnt As Integer
        curToken = ""
        token = ""
        tokenCnt = 0
        For j = i To Len(SearchStr)
            If Mid(SearchStr, j, 1) = "|" Or Mid(SearchStr, j, 1) = Chr(13) Then
                tokenCnt = tokenCnt + 1
                If tokenCnt = TokenNo Then Exit For
                curToken = ""
            Else
                curToken = curToken & Mid(SearchStr, j, 1)
            End If
        Next
        If tokenCnt = TokenNo Then token = curToken
        If Not (tokenCnt = TokenNo) Then
            GetToken13 = ""
        Else
            GetToken13 = token
        End If
    End Function
    ''' <summary>
    ''' Linear scan of SeriesArr starting at index 1, so element 0 is never matched; the first
    ''' matching SeriesId wins, and "" is returned when there is no match. The Series and Product
    ''' getters below follow this same pattern.
    ''' </summary>
    Function GetSeriesName(ByVal SeriesId As Integer) As String
        Dim c1 As Integer
        GetSeriesName = ""
        For c1 = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(c1).SeriesId = SeriesId Then
                GetSeriesName = SeriesArr(c1).SeriesName
                Exit For
            End If
        Next
    End Function
    Function GetSeriesCode(ByVal SeriesId As Integer) As String
        Dim c1 As Integer
        GetSeriesCode = ""
        For c1 = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(c1).SeriesId = SeriesId Then
                GetSeriesCode = SeriesArr(c1).SeriesCode
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Reads from SeriesDCArr instead of SeriesArr, so it uses a separate series table from
    ''' GetSeriesCode.
    ''' </summary>
    Function GetSeriesDCCode(ByVal SeriesId As Integer) As String
        Dim c1 As Integer
        GetSeriesDCCode = ""
        For c1 = 1 To SeriesDCArr.GetLength(0) - 1
            If SeriesDCArr(c1).SeriesId = SeriesId Then
                GetSeriesDCCode = SeriesDCArr(c1).SeriesCode
                Exit For
            End If
        Next
    End Function
    Function GetSeriesType(ByVal SeriesId As Integer) As String
        Dim c1 As Integer
        GetSeriesType = ""
        For c1 = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(c1).SeriesId = SeriesId Then
                GetSeriesType = SeriesArr(c1).SeriesType
                Exit For
            End If
        Next
    End Function
    Function GetSeriesMaturity(ByVal SeriesId As Integer) As String
        Dim c1 As Integer
        GetSeriesMaturity = ""

        For c1 = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(c1).SeriesId = SeriesId Then
                GetSeriesMaturity = SeriesArr(c1).SeriesExpDate
                Exit For
            End If
        Next
    End Function
    Function GetSeriesContractMonth(ByVal SeriesId As Integer) As String
        Dim c1 As Integer
        GetSeriesContractMonth = ""

        For c1 = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(c1).SeriesId = SeriesId Then
                GetSeriesContractMonth = SeriesArr(c1).ContractMonth
                Exit For
            End If
        Next
    End Function
    Function GetProductType(ByVal SeriesId As Integer) As String
        Dim c1 As Integer
        GetProductType = ""
        For c1 = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(c1).SeriesId = SeriesId Then
                GetProductType = SeriesArr(c1).ProdType
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns 0 rather than "" when the series id is not found.
    ''' </summary>
    Function GetProductIdfromSeriesId(ByVal SeriesId As Integer) As Integer
        Dim c1 As Integer
        GetProductIdfromSeriesId = 0
        For c1 = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(c1).SeriesId = SeriesId Then
                GetProductIdfromSeriesId = SeriesArr(c1).ProdId
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Matches the id against SeriesDCArr's SeriesId field and returns that entry's ProdId, or 0.
    ''' </summary>
    Function GetProductIdfromSeriesDCId(ByVal SeriesDCId As Integer) As Integer
        Dim c1 As Integer
        GetProductIdfromSeriesDCId = 0
        For c1 = 1 To SeriesDCArr.GetLength(0) - 1
            If SeriesDCArr(c1).SeriesId = SeriesDCId Then
                GetProductIdfromSeriesDCId = SeriesDCArr(c1).ProdId
                Exit For
            End If
        Next
    End Function

    Function GetSeriesCallPut(ByVal SeriesId As Integer) As String
        Dim c1 As Integer
        GetSeriesCallPut = ""
        For c1 = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(c1).SeriesId = SeriesId Then
                GetSeriesCallPut = SeriesArr(c1).Call_Put
                Exit For
            End If
        Next
    End Function
    Function GetSeriesStrikePrice(ByVal SeriesId As Integer) As Integer
        Dim c1 As Integer
        GetSeriesStrikePrice = 0
        For c1 = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(c1).SeriesId = SeriesId Then
                GetSeriesStrikePrice = SeriesArr(c1).StrikePrice
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the product's ProdCode field from ProdArr, or "" when no entry from index 1 upward
    ''' matches.
    ''' </summary>
    Function GetProductName(ByVal ProductId As Integer) As String
        Dim c1 As Integer
        GetProductName = ""
        For c1 = 1 To ProdArr.GetLength(0) - 1
            If ProdArr(c1).ProdId = ProductId Then
                GetProductName = ProdArr(c1).ProdCode
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Any value other than "A" or "U", including "" or lower-case letters, maps to "Delete".
    ''' </summary>
    Function GetAUDCode(ByVal PassAUD As String) As String
        If PassAUD = "A" Then
            Return "Add"
        ElseIf PassAUD = "U" Then
            Return "Update"
        Else
            Return "Delete"
        End If
    End Function
    Function GetProductPQF(ByVal ProductId As Integer) As String
        Dim c1 As Integer
        GetProductPQF = ""
        For c1 = 1 To ProdArr.GetLength(0) - 1
            If ProdArr(c1).ProdId = ProductId Then
                GetProductPQF = ProdArr(c1).PQFactStr
                Exit For
            End If
        Next
    End Function
    Function GetProductTU(ByVal ProductId As Integer) As String
        Dim c1 As Integer
        GetProductTU = ""
        For c1 = 1 To ProdArr.GetLength(0) - 1
            If ProdArr(c1).ProdId = ProductId Then
                GetProductTU = ProdArr(c1).TreadingUnit
                Exit For
            End If
        Next
    End Function
    Function GetProductTS(ByVal ProductId As Integer) As Integer
        Dim c1 As Integer
        GetProductTS = 0
        For c1 = 1 To ProdArr.GetLength(0) - 1
            If ProdArr(c1).ProdId = ProductId Then
                GetProductTS = ProdArr(c1).TickSize
                Exit For
            End If
        Next
    End Function
    Function GetAssetCode(ByVal ProductId As Integer) As String
        Dim c1 As Integer
        GetAssetCode = ""
        For c1 = 1 To ProdArr.GetLength(0) - 1
            If ProdArr(c1).ProdId = ProductId Then
                GetAssetCode = ProdArr(c1).AssetCode
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Splits NumVal into four bytes, least significant first. 0x01020304 gives {04, 03, 02, 01},
    ''' and -1 gives {FF, FF, FF, FF}, because the masks and the final shift each isolate one byte
    ''' of the two's-complement pattern.
    ''' </summary>
    Function GetInt2ByteArrLE(ByVal NumVal As Integer) As Byte()
        Dim desiredByteArr(3) As Byte
        Dim tVal As Integer
        tVal = NumVal And &HFF
        desiredByteArr(0) = tVal
        tVal = NumVal And &HFF00
        ' Masked value divided by 256 is a Double with no fraction, which Option Strict Off
        ' narrows into the Byte.
        desiredByteArr(1) = tVal / (256 ^ 1)
        tVal = NumVal And &HFF0000
        desiredByteArr(2) = tVal / (256 ^ 2)
        tVal = (NumVal >> 24) And &HFF
        desiredByteArr(3) = tVal
        GetInt2ByteArrLE = desiredByteArr
    End Function
    ''' <summary>
    ''' Same byte split as GetInt2ByteArrLE but stored most significant first: 0x01020304 gives {01,
    ''' 02, 03, 04}.
    ''' </summary>
    Function GetInt2ByteArr(ByVal NumVal As Integer) As Byte()
        Dim desiredByteArr(3) As Byte
        Dim tVal As Integer
        tVal = NumVal And &HFF
        desiredByteArr(3) = tVal
        tVal = NumVal And &HFF00
        desiredByteArr(2) = tVal / (256 ^ 1)
        tVal = NumVal And &HFF0000
        desiredByteArr(1) = tVal / (256 ^ 2)
        tVal = (NumVal >> 24) And &HFF
        desiredByteArr(0) = tVal
        GetInt2ByteArr = desiredByteArr
    End Function
    ''' <summary>
    ''' Produces the little-endian two's-complement bytes of minus the magnitude of NumVal, so 5 and
    ''' -5 both give the bytes of -5. Each byte is inverted, and the +1 carry is added to a byte
    ''' only when every lower byte of the magnitude is zero. For 5: byte 0 is (Not 5)+1 = 251 (FB),
    ''' and the higher bytes are Not 0 = FF, giving FB FF FF FF. Integer.MinValue makes Math.Abs
    ''' throw OverflowException.
    ''' </summary>
    Function GetSignInt2ByteArr(ByVal NumVal As Integer) As Byte()
        Dim desiredByteArr(3) As Byte
        NumVal = Math.Abs(NumVal)
        Dim tVal As Integer
        tVal = NumVal And &HFF
        If tVal <> 0 Then
            desiredByteArr(0) = (Not CByte(tVal)) + 1
        Else
            ' (Not 0)+1 is 256, which does not fit a Byte, so And &HFF wraps it to 0 and the carry
            ' moves on to byte 1.
            desiredByteArr(0) = ((Not CByte(tVal)) + 1) And &HFF
        End If
        tVal = NumVal And &HFF00
        ' For 256: byte 0 is 0, so byte 1 takes the carry, (Not 1)+1 = 255, and bytes 2 and 3 are
        ' FF, giving 00 FF FF FF.
        If (NumVal And &HFF) = 0 Then
            desiredByteArr(1) = ((Not CByte(tVal / 256)) + 1) And &HFF
        Else
            desiredByteArr(1) = Not CByte(tVal / 256)
        End If
        tVal = NumVal And &HFF0000
        If (NumVal And &HFFFF) = 0 Then
            desiredByteArr(2) = ((Not CByte(tVal / 65536)) + 1) And &HFF
        Else
            desiredByteArr(2) = Not CByte(tVal / 65536)
        End If
        ' The Long mask keeps the top byte. After Math.Abs that byte is at most 7F, so it fits
        ' back into the Integer tVal.
        tVal = NumVal And &HFF000000L
        If (NumVal And &HFFFFFF) = 0 Then
            desiredByteArr(3) = ((Not CByte(tVal / 16777216)) + 1) And &HFF
        Else
            desiredByteArr(3) = Not CByte(tVal / 16777216)
        End If
        GetSignInt2ByteArr = desiredByteArr
    End Function
    ''' <summary>
    ''' Returns a four-byte array in which only the first two bytes are filled, low byte first.
    ''' 0x1234 gives {34, 12, 00, 00}.
    ''' </summary>
    Function GetShort2ByteArr(ByVal NumVal As UShort) As Byte()
        Dim desiredByteArr(3) As Byte
        Dim tVal As UShort
        tVal = NumVal And &HFF
        desiredByteArr(0) = tVal
        tVal = NumVal And &HFF00
        desiredByteArr(1) = tVal / (256 ^ 1)
        GetShort2ByteArr = desiredByteArr
    End Function
    ''' <summary>
    ''' Big-endian counterpart: 0x1234 gives {12, 34, 00, 00}, and the last two bytes again stay
    ''' zero.
    ''' </summary>
    Function GetShort2ByteArrBE(ByVal NumVal As UShort) As Byte()
        Dim desiredByteArr(3) As Byte
        Dim tVal As UShort
        tVal = NumVal And &HFF
        desiredByteArr(1) = tVal
        tVal = NumVal And &HFF00
        desiredByteArr(0) = tVal / (256 ^ 1)
        GetShort2ByteArrBE = desiredByteArr
    End Function
    ''' <summary>
    ''' Header row 0 of sheet 0 is set to 30 high even when SheetIndex points at another sheet or is
    ''' out of range. The function declares no return type and assigns no result, so it returns
    ''' Nothing.
    ''' </summary>
    Function SetGridRow(ByRef PassGrid As FpSpread, ByVal SheetIndex As Integer)
        PassGrid.Sheets(0).ColumnHeader.Rows(0).Height = 30
        If SheetIndex <= PassGrid.Sheets.Count - 1 Then
            With PassGrid.Sheets(SheetIndex)
                Dim i As Integer
                ' With two or more header rows, row 0 is blanked and takes row 1's alignment. The
                ' column loop below then copies that alignment onto every data column.
                If .ColumnHeader.Rows.Count >= 2 Then
                    For i = 0 To .ColumnHeader.Columns.Count - 1
                        .ColumnHeader.Cells(0, i).Text = ""
                        .ColumnHeader.Cells(0, i).HorizontalAlignment = .ColumnHeader.Cells(1, i).HorizontalAlignment
                    Next
                End If

                ' Every column is made read-only.
                For i = 0 To .Columns.Count - 1
                    .Columns(i).Locked = True
                    .Columns(i).HorizontalAlignment = .ColumnHeader.Cells(0, i).HorizontalAlignment
                Next
            End With
        End If
    End Function
    ''' <summary>
    ''' Removes every character whose code is 32 or below, spaces and control characters, from
    ''' anywhere in the string, not just the ends. For example, " A B" &amp; vbTab gives "AB". Null
    ''' or empty input gives "".
    ''' </summary>
    Function GetTrimmedStr(ByRef PassStr As String) As String
        GetTrimmedStr = ""
        If Not String.IsNullOrEmpty(PassStr) Then
            Dim i As Integer
            For i = 0 To PassStr.Length - 1
                If Asc(PassStr.Chars(i)) > 32 Then
                    GetTrimmedStr = GetTrimmedStr + PassStr.Substring(i, 1)
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Same filter as GetTrimmedStr: characters with codes up to 32, spaces included, are dropped.
    ''' </summary>
    Function GetTrimmedStrWO32(ByRef PassStr As String) As String
        GetTrimmedStrWO32 = ""
        If Not String.IsNullOrEmpty(PassStr) Then
            Dim i As Integer
            For i = 0 To PassStr.Length - 1
                If Asc(PassStr.Chars(i)) > 32 Then
                    GetTrimmedStrWO32 = GetTrimmedStrWO32 + PassStr.Substring(i, 1)
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Keeps spaces and drops only characters below 32, so "A" &amp; Chr(0) &amp; "B C" becomes "AB
    ''' C".
    ''' </summary>
    Function GetTrimmedStr32(ByRef PassStr As String) As String
        GetTrimmedStr32 = ""
        If Not String.IsNullOrEmpty(PassStr) Then
            Dim i As Integer
            For i = 0 To PassStr.Length - 1
                If Asc(PassStr.Chars(i)) >= 32 Then
                    GetTrimmedStr32 = GetTrimmedStr32 + PassStr.Substring(i, 1)
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Parses PassTime, shifts it by TCorrection and returns only "HH:MM:SS", so any change of day
    ''' is lost. TCorrection is read as a sign followed by "HH:MM", and the sign applies to both
    ''' hours and minutes. "+02:00" turns "23:00:00" into "01:00:00".
    ''' </summary>
    Function GetNewTime(ByVal PassTime As String) As String
        Dim tCTime As DateTime
        tCTime = CDate(PassTime)

        If Not (Mid(TCorrection, 2) = "00:00") Then
            Dim tHrs As Double
            ' Characters 2-3 hold the hours and 5-6 the minutes; the Mid text is converted to a
            ' number implicitly under Option Strict Off.
            tHrs = Mid(TCorrection, 2, 2) * IIf(Mid(TCorrection, 1, 1) = "+", 1, -1)
            Dim tMin As Double
            tMin = Mid(TCorrection, 5, 2) * IIf(Mid(TCorrection, 1, 1) = "+", 1, -1)
            tCTime = tCTime.AddHours(tHrs)
            tCTime = tCTime.AddMinutes(tMin)
        End If
        GetNewTime = Format(tCTime.Hour, "00") & ":" & Format(tCTime.Minute, "00") & ":" & Format(tCTime.Second, "00")
    End Function
    ''' <summary>
    ''' Decodes a string whose characters carry binary values. Characters 1-3 are hour, minute and
    ''' second, 4-5 are the year as high*100+low, 6 is the month and 7 the day. The time is then
    ''' passed through GetNewTime unless WithoutCorrection is set. The function has no declared
    ''' return type, so it returns an Object holding the string.
    ''' </summary>
    Function GetTimeStr(ByVal TimeStr As String, Optional ByVal WithoutCorrection As Boolean = False)
        Dim c As String
        c = ""
        Try

            If Len(TimeStr) >= 7 Then
                c = c & Format(Asc(Mid(TimeStr, 7, 1)), "00") & "-"
                c = c & Format(Asc(Mid(TimeStr, 6, 1)), "00") & "-"
                ' Year characters with codes 0 and 5 give 0*100+5, shown as "0005" by the
                ' four-digit format.
                c = c & Format(Asc(Mid(TimeStr, 4, 1)) * 100 + Asc(Mid(TimeStr, 5, 1)), "0000") & " "
                Dim tTimeStr As String
                tTimeStr = Format(Asc(Mid(TimeStr, 1, 1)), "00") & ":"
                tTimeStr = tTimeStr & Format(Asc(Mid(TimeStr, 2, 1)), "00") & ":"
                tTimeStr = tTimeStr & Format(Asc(Mid(TimeStr, 3, 1)), "00")
                ' Only the time part is corrected; the date text above is already built, so a
                ' shift past midnight leaves the day unchanged.
                If Not WithoutCorrection Then
                    tTimeStr = GetNewTime(tTimeStr)
                End If
                c = c & tTimeStr
            End If
            ' Input shorter than seven characters yields "".
            GetTimeStr = c
        Catch ex As Exception
            GetTimeStr = "00-00-0000 00:00:00"
        End Try
    End Function
    ''' <summary>
    ''' Reads "DD-MM-YYYY HH:MM:SS" text at fixed positions into an eight-byte array in the order
    ''' hour, minute, second, century, year, month, day. That is the same field order GetTimeStr
    ''' decodes. Byte 7 stays 0.
    ''' </summary>
    Function GetDateTimeArr(ByVal TimeStr As String) As Byte()
        Dim resArr(7) As Byte
        ' If a Substring or Val call fails, the catch returns the array with only the fields set
        ' so far and zeros elsewhere.
        Try
            If Len(TimeStr) >= 7 Then
                resArr(6) = Val(TimeStr.Substring(0, 2)) 'Day
                resArr(5) = Val(TimeStr.Substring(3, 2)) 'Month
                ' Only the last two year digits (positions 8-9) are read; the century byte is
                ' always written as 20.
                resArr(4) = Val(TimeStr.Substring(8, 2)) 'Year LSB
                resArr(3) = 20                           'Year MSB
                resArr(0) = Val(TimeStr.Substring(11, 2))
                resArr(1) = Val(TimeStr.Substring(14, 2))
                resArr(2) = Val(TimeStr.Substring(17, 2))
            End If
            GetDateTimeArr = resArr
        Catch ex As Exception
            GetDateTimeArr = resArr
        End Try
    End Function
    ''' <summary>
    ''' Decodes four byte-coded characters: characters 1-2 are the year as high*100+low, 3 is the
    ''' month and 4 the day. The result is "DD-MM-YYYY " with a trailing space, and input shorter
    ''' than four characters gives "". The return type is undeclared, so it comes back as an Object.
    ''' </summary>
    Function GetDateStr(ByVal TimeStr As String)
        Dim c As String
        c = ""
        If Len(TimeStr) >= 4 Then
            c = c & Format(Asc(Mid(TimeStr, 4, 1)), "00") & "-"
            c = c & Format(Asc(Mid(TimeStr, 3, 1)), "00") & "-"
            c = c & Format(Asc(Mid(TimeStr, 1, 1)) * 100 + Asc(Mid(TimeStr, 2, 1)), "0000") & " "
            Dim tTimeStr As String
            c = c & tTimeStr
        End If
        GetDateStr = c
    End Function
    ''' <summary>
    ''' Maps a short order-type name to its one-letter code; any name not listed returns "".
    ''' GetOrderTypeName reverses this mapping.
    ''' </summary>
    Function GetOrderType(ByVal OrdType As String) As String
        GetOrderType = ""
        Select Case OrdType
            Case "Limit"
                GetOrderType = "L"
            Case "PFRC"
                GetOrderType = "C"
            Case "PFRK"
                GetOrderType = "P"
            Case "SL-C"
                GetOrderType = "S"
            Case "SL-N"
                GetOrderType = "N"
            Case "ERT"
                GetOrderType = "E"
        End Select
    End Function
    ''' <summary>
    ''' FullFlag picks the long description or the short name that GetOrderType accepts; "L" gives
    ''' "Limit" either way, and unknown codes give "".
    ''' </summary>
    Function GetOrderTypeName(ByVal OrdType As String, ByVal FullFlag As Boolean) As String
        GetOrderTypeName = ""
        If OrdType = "L" Then
            GetOrderTypeName = IIf(FullFlag, "Limit", "Limit")
        ElseIf OrdType = "C" Then
            GetOrderTypeName = IIf(FullFlag, "Partial Fill Rest Convert", "PFRC")
        ElseIf OrdType = "P" Then
            GetOrderTypeName = IIf(FullFlag, "Partial Fill Rest Kill", "PFRK")
        ElseIf OrdType = "S" Then
            GetOrderTypeName = IIf(FullFlag, "Stoploss (Converted)", "SL-C")
        ElseIf OrdType = "N" Then
            GetOrderTypeName = IIf(FullFlag, "Stoploss (Non Converted)", "SL-N")
        ElseIf OrdType = "E" Then
            GetOrderTypeName = IIf(FullFlag, "Error Rectification", "ERT")
        End If
    End Function
    ''' <summary>
    ''' Reads the shared TraderStatus code. A code outside the eight listed is never assigned a
    ''' value, so the function returns Nothing rather than "".
    ''' </summary>
    Function GetTraderStatusName() As String
        If TraderStatus = "A" Then
            GetTraderStatusName = "ACTIVE"
        ElseIf TraderStatus = "S" Then
            GetTraderStatusName = "SUSPENDED"
        ElseIf TraderStatus = "I" Then
            GetTraderStatusName = "INACTIVE"
        ElseIf TraderStatus = "E" Then
            GetTraderStatusName = "EXPELLED"
        ElseIf TraderStatus = "D" Then
            GetTraderStatusName = "DEFAULTER"
        ElseIf TraderStatus = "C" Then
            GetTraderStatusName = "CLOSE-OUT"
        ElseIf TraderStatus = "N" Then
            GetTraderStatusName = "NO STATUS"
        ElseIf TraderStatus = "Q" Then
            GetTraderStatusName = "SQUARE OFF"
        End If
    End Function

    ''' <summary>
    ''' Any eConnStatus value not tested here returns "".
    ''' </summary>
    Function GetConnStatusName(ByVal PassConnStat As eConnStatus) As String
        GetConnStatusName = ""
        If PassConnStat = eConnStatus.NO_STATUS Then
            GetConnStatusName = "IDLE"
        ElseIf PassConnStat = eConnStatus.CONNECTING Then
            GetConnStatusName = "Connecting"
        ElseIf PassConnStat = eConnStatus.CONNECTED Then
            GetConnStatusName = "Connected"
        ElseIf PassConnStat = eConnStatus.FAILED Then
            GetConnStatusName = "Failed"
        End If
    End Function

    ''' <summary>
    ''' Values other than the three tested leave the result unassigned, so the function returns
    ''' Nothing.
    ''' </summary>
    Function GetLogOnStatusName(ByVal PassLOStat As eLogOnStatus) As String
        If PassLOStat = eLogOnStatus.NOT_LOGGED_ON Then
            GetLogOnStatusName = "Not Logged On"
        ElseIf PassLOStat = eLogOnStatus.LOGGED_ON Then
            GetLogOnStatusName = "Logged On"
        ElseIf PassLOStat = eLogOnStatus.LOGGED_OUT Then
            GetLogOnStatusName = "Logged Out"
        End If
    End Function

    ''' <summary>
    ''' Turns a numeric return reason from 1 to 20 into text; any other id returns "".
    ''' </summary>
    Function GetReasonForRetOrd(ByVal ReasonId As Integer) As String
        GetReasonForRetOrd = ""
        Select Case ReasonId
            Case 1
                GetReasonForRetOrd = "Contract Suspension"
            Case 2
                GetReasonForRetOrd = "Trading Member Suspension"
            Case 3
                GetReasonForRetOrd = "Clearing Member Suspension"
            Case 4
                GetReasonForRetOrd = "Trading Member Limit Violation"
            Case 5
                GetReasonForRetOrd = "Clearing Member Limit Violation"
            Case 6
                GetReasonForRetOrd = "Client Limit Violation"
            Case 7
                GetReasonForRetOrd = "Trading Member put under Risk Reduction"
            Case 8
                GetReasonForRetOrd = "Clearing Member put under Risk Reduction"
            Case 9
                GetReasonForRetOrd = "Client Suspension"
            Case 10
                GetReasonForRetOrd = "Order outside Daily Price Range"
            Case 11
                GetReasonForRetOrd = "Dealer's trading right removed"
            Case 12
                GetReasonForRetOrd = "Order Price is out of Daily Price Range"
            Case 13
                GetReasonForRetOrd = "Order Fully rejected due to Self Match Trade Prevention"
            Case 14
                GetReasonForRetOrd = "Order Partial rejected due to Self Match Trade Prevention"
            Case 15
                GetReasonForRetOrd = "Order returned due to Blocked Qty Violation"
            Case 16
                GetReasonForRetOrd = "Order returned due to Square Off Check Failure"
            Case 17
                GetReasonForRetOrd = "Trading Member under Square Off Mode"
            Case 18
                GetReasonForRetOrd = "Client under Square Off Mode"
            Case 19
                GetReasonForRetOrd = "UniqueId Blocking"
            Case 20
                GetReasonForRetOrd = "Order returned on Market Resumed from Halt"
        End Select
    End Function
    ''' <summary>
    ''' Separate numbering, 1 to 25, from GetReasonForRetOrd, so the same id gives different text in
    ''' the two tables. Ids outside 1 to 25 return Nothing.
    ''' </summary>
    Function GetReasonForRetOrd_old(ByVal ReasonId As Integer) As String
        If ReasonId = 1 Then
            GetReasonForRetOrd_old = "Member Trader suspension"
        ElseIf ReasonId = 2 Then
            GetReasonForRetOrd_old = "Limit reduced"
        ElseIf ReasonId = 3 Then
            GetReasonForRetOrd_old = "System failure"
        ElseIf ReasonId = 4 Then
            GetReasonForRetOrd_old = "Series suspension"
        ElseIf ReasonId = 5 Then
            GetReasonForRetOrd_old = "Opposite Member Trader suspension"
        ElseIf ReasonId = 6 Then
            GetReasonForRetOrd_old = "Stop-Loss convert failed"
        ElseIf ReasonId = 7 Then
            GetReasonForRetOrd_old = "Custodian suspended"
        ElseIf ReasonId = 8 Then
            GetReasonForRetOrd_old = "Member Trader expelled"
        ElseIf ReasonId = 9 Then
            GetReasonForRetOrd_old = "Member Trader inactive"
        ElseIf ReasonId = 10 Then
            GetReasonForRetOrd_old = "Member Trader default"
        ElseIf ReasonId = 11 Then
            GetReasonForRetOrd_old = "One side suspension"
        ElseIf ReasonId = 12 Then
            GetReasonForRetOrd_old = "Circuit Filter violation"
        ElseIf ReasonId = 13 Then
            GetReasonForRetOrd_old = "Opposite Member Trader expelled"
        ElseIf ReasonId = 14 Then
            GetReasonForRetOrd_old = "Opposite Member Trader inactive"
        ElseIf ReasonId = 15 Then
            GetReasonForRetOrd_old = "Opposite Member Trader default"
        ElseIf ReasonId = 16 Then
            GetReasonForRetOrd_old = "Custodian expelled"
        ElseIf ReasonId = 17 Then
            GetReasonForRetOrd_old = "Custodian inactive"
        ElseIf ReasonId = 18 Then
            GetReasonForRetOrd_old = "Custodian default"
        ElseIf ReasonId = 19 Then
            GetReasonForRetOrd_old = "Custodian Limit reduced"
        ElseIf ReasonId = 20 Then
            GetReasonForRetOrd_old = "Limit Violated"
        ElseIf ReasonId = 21 Then
            GetReasonForRetOrd_old = "Custodian Limit violated"
        ElseIf ReasonId = 22 Then
            GetReasonForRetOrd_old = "Trading rights removed"
        ElseIf ReasonId = 23 Then
            GetReasonForRetOrd_old = "Opposite Member Trading rights removed"
        ElseIf ReasonId = 24 Then
            GetReasonForRetOrd_old = "Trader Group changed"
        ElseIf ReasonId = 25 Then
            GetReasonForRetOrd_old = "Member Blocked"
        End If
    End Function
    ''' <summary>
    ''' FullFlag picks the full word or the one-letter code itself; letters other than the six
    ''' tested return Nothing.
    ''' </summary>
    Function GetStatus(ByVal OrdType As String, ByVal FullFlag As Boolean) As String
        If OrdType = "A" Then
            GetStatus = IIf(FullFlag, "Active", "A")
        ElseIf OrdType = "S" Then
            GetStatus = IIf(FullFlag, "Suspended", "S")
        ElseIf OrdType = "I" Then
            GetStatus = IIf(FullFlag, "Inactive", "I")
        ElseIf OrdType = "E" Then
            GetStatus = IIf(FullFlag, "Expelled", "E")
        ElseIf OrdType = "D" Then
            GetStatus = IIf(FullFlag, "Defaulter", "D")
        ElseIf OrdType = "C" Then
            GetStatus = IIf(FullFlag, "Close Out", "C")
        End If
    End Function

    ''' <summary>
    ''' Makes sure the Client folder under the application's startup path exists, and returns its
    ''' path whether or not it had to be created.
    ''' </summary>
    Function CheckClientDir() As String
        Dim tFolderName As String
        tFolderName = Application.StartupPath.ToString & "\Client"
        If Not System.IO.Directory.Exists(tFolderName) Then
            System.IO.Directory.CreateDirectory(tFolderName)
            CheckClientDir = tFolderName
        End If
        Return tFolderName
    End Function
    ''' <summary>
    ''' tFileName is a folder path. The name is built from the number of entries in it: the loop
    ''' leaves file_no at the last index, so three entries give file_max 2 and "MW3.Ini". An empty
    ''' folder and a folder with one entry both give "MW1.Ini".
    ''' </summary>
    Function CheckFileExist(ByVal tFileName As String) As String
        Dim tFileName1 As String
        Dim entries As String()
        Dim i As Integer
        Dim file_max As Integer
        Dim file_no As Integer
        entries = System.IO.Directory.GetFileSystemEntries(tFileName)

        For i = 0 To UBound(entries)
            file_no = i
        Next
        file_max = file_no
        tFileName1 = tFileName + "\MW" + CStr(file_max + 1) + ".Ini"
        ' If that name is taken, the next number is returned without checking whether it exists
        ' too.
        If System.IO.File.Exists(tFileName1) = True Then
            tFileName1 = tFileName + "\MW" + CStr(file_max + 2) + ".Ini"
        End If
        CheckFileExist = tFileName1
    End Function
End Module
