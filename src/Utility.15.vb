Partial Module Utility

    ''' <summary>
    ''' Reads NoBytes bytes at Offset as an unsigned big-endian number, the inverse of
    ''' GetInt2ByteArr and GetShort2ByteArrBE. Four bytes give the Integer of the same bit pattern.
    ''' </summary>
    Public Function GetNumber(ByVal ByteArr() As Byte, ByVal Offset As Integer, ByVal NoBytes As Integer) As Integer
        Return CInt(ToSigned(ReadNumber(ByteArr, Offset, NoBytes, False), 4))
    End Function

    ''' <summary>
    ''' Little-endian GetNumber, the inverse of GetInt2ByteArrLE and GetShort2ByteArr.
    ''' </summary>
    Public Function GetNumberLE(ByVal ByteArr() As Byte, ByVal Offset As Integer, ByVal NoBytes As Integer) As Integer
        Return CInt(ToSigned(ReadNumber(ByteArr, Offset, NoBytes, True), 4))
    End Function

    ''' <summary>
    ''' Reads a signed (two's complement) big-endian number, such as a negative price or quantity
    ''' change written by GetInt2ByteArr.
    ''' </summary>
    Public Function GetNumberBoth(ByVal ByteArr() As Byte, ByVal Offset As Integer, ByVal NoBytes As Integer) As Integer
        Return CInt(ToSigned(ReadNumber(ByteArr, Offset, NoBytes, False), NoBytes))
    End Function

    ''' <summary>
    ''' Signed little-endian number, the inverse of GetSignInt2ByteArr for negative values.
    ''' </summary>
    Public Function GetNumberBothLE(ByVal ByteArr() As Byte, ByVal Offset As Integer, ByVal NoBytes As Integer) As Integer
        Return CInt(ToSigned(ReadNumber(ByteArr, Offset, NoBytes, True), NoBytes))
    End Function

    ''' <summary>
    ''' Big-endian number of up to 8 bytes, such as a total traded value.
    ''' </summary>
    Public Function GetNumberLong(ByVal ByteArr() As Byte, ByVal Offset As Integer, ByVal NoBytes As Integer) As Long
        Return ToSigned(ReadNumber(ByteArr, Offset, NoBytes, False), 8)
    End Function

    ''' <summary>
    ''' Signed big-endian number of up to 8 bytes.
    ''' </summary>
    Public Function GetNumberLongBoth(ByVal ByteArr() As Byte, ByVal Offset As Integer, ByVal NoBytes As Integer) As Long
        Return ToSigned(ReadNumber(ByteArr, Offset, NoBytes, False), NoBytes)
    End Function

    Private Function ReadNumber(ByVal ByteArr() As Byte, ByVal Offset As Integer, ByVal NoBytes As Integer, ByVal LEFlag As Boolean) As ULong
        Dim NumVal As ULong = 0
        For i As Integer = 0 To NoBytes - 1
            NumVal = (NumVal << 8) Or ByteArr(Offset + If(LEFlag, NoBytes - 1 - i, i))
        Next
        Return NumVal
    End Function

    ''' <summary>
    ''' Takes the low NoBytes bytes of NumVal as a two's complement number.
    ''' </summary>
    Private Function ToSigned(ByVal NumVal As ULong, ByVal NoBytes As Integer) As Long
        Dim ShiftBits As Integer = 64 - NoBytes * 8
        Return BitConverter.ToInt64(BitConverter.GetBytes(NumVal << ShiftBits), 0) >> ShiftBits
    End Function

    ''' <summary>
    ''' Row count of a reply in packets of RepPacketSize_New bytes: the 2-byte counts at CountPos
    ''' of every packet added up, as GetDLRows does for RepPacketSize packets.
    ''' </summary>
    Public Function GetDLRows_New(ByRef ByteArr() As Byte, ByVal CountPos As Integer) As Integer
        For PacketNo As Integer = 0 To CInt(ByteArr.Length / Init.RepPacketSize_New) - 1
            GetDLRows_New += GetNumber(ByteArr, PacketNo * Init.RepPacketSize_New + CountPos, 2)
        Next
    End Function

    ''' <summary>
    ''' True when the NoBytes bytes at Offset are all 255, the value a reply sends for "none".
    ''' </summary>
    Public Function AreAll255(ByVal ByteArr() As Byte, ByVal Offset As Integer, ByVal NoBytes As Integer) As Boolean
        For i As Integer = Offset To Offset + NoBytes - 1
            If ByteArr(i) <> 255 Then Return False
        Next
        Return True
    End Function

    Public Function SetAll255(ByVal NoBytes As Integer) As Byte()
        Dim ByteArr(NoBytes - 1) As Byte
        For i As Integer = 0 To NoBytes - 1
            ByteArr(i) = 255
        Next
        Return ByteArr
    End Function

    ''' <summary>
    ''' Shows Status and StatusText in a window's reply image and text labels and returns Status.
    ''' </summary>
    Public Function UpdateFBStatus(ByVal ImageLabel As Label, ByVal TextLabel As Label, ByVal Status As eFBStatus, ByVal StatusText As String) As eFBStatus
        Select Case Status
            Case eFBStatus.eFBStatus_Success
                ImageLabel.Image = SystemIcons.Information.ToBitmap
                TextLabel.ForeColor = Color.DarkGreen
            Case eFBStatus.eFBStatus_Warning
                ImageLabel.Image = SystemIcons.Warning.ToBitmap
                TextLabel.ForeColor = Color.Blue
            Case Else
                ImageLabel.Image = SystemIcons.Error.ToBitmap
                TextLabel.ForeColor = Color.Red
        End Select
        TextLabel.Text = StatusText
        TextLabel.Refresh()
        Return Status
    End Function

    ''' <summary>
    ''' Shows the reply code and text of a reply (layouts at the top of MsgBridge.vb) and returns
    ''' Success for code 0, Error for any other.
    ''' </summary>
    Public Function UpdateFBStatus(ByVal ImageLabel As Label, ByVal TextLabel As Label, ByVal ReplyArr() As Byte) As eFBStatus
        Dim CodePos As Integer = 8, TextPos As Integer = 12, TextLen As Integer = 40
        If GetNumber(ReplyArr, 0, 4) < 1000 Then
            CodePos = 12 : TextPos = 16
        ElseIf ReplyArr(8) <> 0 Then
            CodePos = eBroadCastReply.RepCode : TextPos = eBroadCastReply.RepText : TextLen = 150
        End If
        Dim ReplyText As String = GetTrimmedStr32(System.Text.Encoding.UTF8.GetString(ReplyArr, TextPos, Math.Min(TextLen, ReplyArr.Length - TextPos))).Trim
        Return UpdateFBStatus(ImageLabel, TextLabel, IIf(GetNumber(ReplyArr, CodePos, 4) = 0, eFBStatus.eFBStatus_Success, eFBStatus.eFBStatus_Error), ReplyText)
    End Function

End Module
