' Moves order records between pipe-delimited .dat files under Init.PathStr: pending files
' (DL_PEND_ORD, DL_PEND_SL_ORD, DL_PEND_INST_ORD, DL_PEND_ORD_DC) and the matching returned files.
' Most passes follow the same pattern. A pending file is read line by line, and lines that stay
' are written to tmp.seldarex. Matched lines are rebuilt into a return-record layout with a reason
' id and collected in a StringBuilder. Then tmp.seldarex is copied over the pending file, and the
' builder is appended to the return file. UpdateSLOrder works differently: it moves stop-loss
' lines into the regular pending file and edits instrument lines in place. Two event handlers keep
' a toolbar button and a menu item checked together.
Imports System.Text
Imports System.IO.Ports
Imports System.Security.Cryptography
Imports System.Math
Imports System.Data.OleDb
Imports System.IO


Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves DC pending orders whose field 7 equals OrderId into DL_RET_ORD_DC.dat, with
    ''' OrderRetReasonId as the reason; returns True whether or not the pending file exists or any
    ''' line matched.
    ''' </summary>
    Function UpdatePendOrderDC_SMTP(ByVal OrderId As String, ByVal OrderRetReasonId As Integer) As Boolean
        Dim FileName As String = Init.PathStr & "\DL_PEND_ORD_DC.dat"
        Dim sReadLine As String
        Dim sDetail(), st As String
        Dim mReadFile As StreamReader
        Dim mWriteFile As StreamWriter
        Dim sb As New StringBuilder
        ' dir is the source of the copy back over the pending file at the end of the pass.
        Dim dir As String = Init.PathStr & "\tmp.seldarex"
        Dim filepath As String = Init.PathStr & "\DL_RET_ORD_DC.dat"
        Dim filepathtmp As String = Init.PathStr & "\tmp.seldarex"
        ' If the pending file is missing, no file is touched and the call still returns True.
        If File.Exists(FileName) = True Then

            ' tmp.seldarex is the scratch file for every method in this file, and each pass truncates
            ' it first. None of these methods may run while another is between this point and the
            ' copy back.
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' Each line needs at least 8 fields to reach this test, so a shorter or blank line
                ' makes sDetail(7) throw; the string match is exact, including case and spaces.
                If sDetail(7) <> OrderId Then
                    st = Replace(sReadLine, vbCrLf, "")
                    mWriteFile.WriteLine(st)
                Else
                    ' A matched line becomes a 14-field return record: fields 0 to 3, the reason,
                    ' then source fields 8, 4, 10, 5, 6, 7, 9, 12, 13, with field 11 dropped. For
                    ' example, "a|b|c|d|e|f|g|X|h|i|j|k|l|m" with OrderId X and reason 3 gives
                    ' "a|b|c|d|3|h|e|j|f|g|X|i|l|m".
                    sb.Append(sDetail(0).ToString & "|")
                    sb.Append(sDetail(1).ToString & "|")
                    sb.Append(sDetail(2).ToString & "|")
                    sb.Append(sDetail(3).ToString & "|")
                    sb.Append(OrderRetReasonId.ToString & "|")
                    sb.Append(sDetail(8).ToString & "|")
                    sb.Append(sDetail(4).ToString & "|")
                    sb.Append(sDetail(10).ToString & "|")
                    sb.Append(sDetail(5).ToString & "|")
                    sb.Append(sDetail(6).ToString & "|")
                    sb.Append(sDetail(7).ToString & "|")
                    sb.Append(sDetail(9).ToString & "|")
                    sb.Append(sDetail(12).ToString & "|")
                    sb.Append(sDetail(13).ToString & vbCrLf)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            ' Both streams are closed before the copy because the writer still holds tmp.seldarex
            ' open and may not have flushed its last lines.
            mReadFile.Close()
            mWriteFile.Close()
            ' From here on, the matched lines exist only in sb until the append below writes them
            ' out.
            File.Copy(dir, FileName, True)
            ' Append mode creates the return file if it is absent. Every matched line is appended,
            ' and when nothing matched the empty builder adds nothing.
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_ORD_DC.dat", sb.ToString, True)
        End If
        Return True
    End Function

    ''' <summary>
    ''' For series tmpSeriesId, moves the matching lines of the order, stop-loss and instrument
    ''' pending files into their return files with the fixed reason "1"; with no As clause it
    ''' returns Object, and the value is always Nothing.
    ''' </summary>
    Function UpdatePendOrder(ByVal tmpSeriesId As Integer)
        Dim sb As New StringBuilder
        Dim FileName As String = Init.PathStr & "\DL_PEND_ORD.dat"
        Dim sReadLine As String
        Dim sDetail(), st As String
        Dim mReadFile As StreamReader
        Dim mWriteFile As StreamWriter
        Dim dir As String = Init.PathStr & "\tmp.seldarex"
        Dim filepath As String = Init.PathStr & "\DL_RET_ORD.dat"
        Dim filepathtmp As String = Init.PathStr & "\tmp.seldarex"
        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' Val reads the leading number of field 0 as a Double, so " 12" and "12.0" both
                ' match series 12, while non-numeric text reads as 0 and matches only when
                ' tmpSeriesId is 0.
                If Val(sDetail(0)) <> tmpSeriesId Then
                    st = Replace(sReadLine, vbCrLf, "")
                    mWriteFile.WriteLine(st)
                Else
                    ' The 13-field return record is fields 0 to 3, "1", then source fields 8, 4,
                    ' 10, 5, 6, 7, 9, 12; a matched line therefore needs at least 13 fields, and
                    ' field 11 and anything past 12 are dropped.
                    sb.Append(sDetail(0).ToString & "|")
                    sb.Append(sDetail(1).ToString & "|")
                    sb.Append(sDetail(2).ToString & "|")
                    sb.Append(sDetail(3).ToString & "|")
                    sb.Append("1|")
                    sb.Append(sDetail(8).ToString & "|")
                    sb.Append(sDetail(4).ToString & "|")
                    sb.Append(sDetail(10).ToString & "|")
                    sb.Append(sDetail(5).ToString & "|")
                    sb.Append(sDetail(6).ToString & "|")
                    sb.Append(sDetail(7).ToString & "|")
                    sb.Append(sDetail(9).ToString & "|")
                    sb.Append(sDetail(12).ToString & vbCrLf)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_ORD.dat", sb.ToString, True)
        End If

        ' The builder is reset so order records are not written again into the stop-loss return
        ' file; the reader, writer and scratch file are reused for the next pass.
        sb = New StringBuilder
        FileName = Init.PathStr & "\DL_PEND_SL_ORD.dat"


        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                If Val(sDetail(0)) <> tmpSeriesId Then
                    st = Replace(sReadLine, vbCrLf, "")
                    mWriteFile.WriteLine(st)
                Else
                    ' Stop-loss records keep their source order and insert "1" after field 4, so
                    ' the reason sits at index 5 here rather than index 4, and 13 source fields
                    ' become 14.
                    sb.Append(sDetail(0).ToString & "|")
                    sb.Append(sDetail(1).ToString & "|")
                    sb.Append(sDetail(2).ToString & "|")
                    sb.Append(sDetail(3).ToString & "|")
                    sb.Append(sDetail(4).ToString & "|")
                    sb.Append("1|")
                    sb.Append(sDetail(5).ToString & "|")
                    sb.Append(sDetail(6).ToString & "|")
                    sb.Append(sDetail(7).ToString & "|")
                    sb.Append(sDetail(8).ToString & "|")
                    sb.Append(sDetail(9).ToString & "|")
                    sb.Append(sDetail(10).ToString & "|")
                    sb.Append(sDetail(11).ToString & "|")
                    sb.Append(sDetail(12).ToString & vbCrLf)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_SL_ORD.dat", sb.ToString, True)
        End If

        'BOD
        sb = New StringBuilder
        ' Instrument orders go through the same filter-and-move pass with their own layout.
        FileName = Init.PathStr & "\DL_PEND_INST_ORD.dat"
        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                If Val(sDetail(0)) <> tmpSeriesId Then
                    st = Replace(sReadLine, vbCrLf, "")
                    mWriteFile.WriteLine(st)
                Else
                    ' The instrument return record has 12 fields: 0 to 3, "1", then 4, 5, 8, 11,
                    ' 6, 9, 12, with source fields 7 and 10 dropped.
                    sb.Append(sDetail(0).ToString & "|")
                    sb.Append(sDetail(1).ToString & "|")
                    sb.Append(sDetail(2).ToString & "|")
                    sb.Append(sDetail(3).ToString & "|")
                    sb.Append("1|")
                    sb.Append(sDetail(4).ToString & "|")
                    sb.Append(sDetail(5).ToString & "|")
                    sb.Append(sDetail(8).ToString & "|")
                    sb.Append(sDetail(11).ToString & "|")
                    sb.Append(sDetail(6).ToString & "|")
                    sb.Append(sDetail(9).ToString & "|")
                    sb.Append(sDetail(12).ToString & vbCrLf)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_INST_ORD.dat", sb.ToString, True)
        End If

        ' Callers get Nothing here whatever happened in the three passes.
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves every pending order, whatever its series or client, into the returned files. Nothing
    ''' is written to tmp.seldarex, so the pending files are left empty after the copy back.
    ''' </summary>
    Function UpdateAllPendOrders(Optional RetReasonId As Integer = 2)
        Dim sb As New StringBuilder
        Dim FileName As String = Init.PathStr & "\DL_PEND_ORD.dat"
        Dim sReadLine As String
        Dim sDetail(), st As String
        Dim mReadFile As StreamReader
        Dim mWriteFile As StreamWriter
        Dim dir As String = Init.PathStr & "\tmp.seldarex"
        Dim filepath As String = Init.PathStr & "\DL_RET_ORD.dat"
        Dim filepathtmp As String = Init.PathStr & "\tmp.seldarex"
        ' The record layouts below match UpdatePendOrder, with RetReasonId in place of the fixed
        ' "1".
        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")

                ' A line with 12 or fewer fields is neither returned nor kept, so it is gone once
                ' tmp.seldarex replaces the pending file.
                If sDetail.Length > 12 Then
                    ' RetReasonId is at index 4 here; with the default of 2, a 13-field pending
                    ' line "a|b|c|d|e|f|g|h|i|j|k|l|m" returns as "a|b|c|d|2|i|e|k|f|g|h|j|m".
                    sb.Append(sDetail(0).ToString & "|")
                    sb.Append(sDetail(1).ToString & "|")
                    sb.Append(sDetail(2).ToString & "|")
                    sb.Append(sDetail(3).ToString & "|")
                    sb.Append(RetReasonId.ToString.Trim & "|")
                    sb.Append(sDetail(8).ToString & "|")
                    sb.Append(sDetail(4).ToString & "|")
                    sb.Append(sDetail(10).ToString & "|")
                    sb.Append(sDetail(5).ToString & "|")
                    sb.Append(sDetail(6).ToString & "|")
                    sb.Append(sDetail(7).ToString & "|")
                    sb.Append(sDetail(9).ToString & "|")
                    sb.Append(sDetail(12).ToString & vbCrLf)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_ORD.dat", sb.ToString, True)
        End If

        sb = New StringBuilder
        FileName = Init.PathStr & "\DL_PEND_SL_ORD.dat"


        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' Stop-loss lines use the same more-than-12 guard, which guarantees field 12
                ' exists; the reason lands at index 5.
                If sDetail.Length > 12 Then
                    sb.Append(sDetail(0).ToString & "|")
                    sb.Append(sDetail(1).ToString & "|")
                    sb.Append(sDetail(2).ToString & "|")
                    sb.Append(sDetail(3).ToString & "|")
                    sb.Append(sDetail(4).ToString & "|")
                    sb.Append(RetReasonId.ToString.Trim & "|")
                    sb.Append(sDetail(5).ToString & "|")
                    sb.Append(sDetail(6).ToString & "|")
                    sb.Append(sDetail(7).ToString & "|")
                    sb.Append(sDetail(8).ToString & "|")
                    sb.Append(sDetail(9).ToString & "|")
                    sb.Append(sDetail(10).ToString & "|")
                    sb.Append(sDetail(11).ToString & "|")
                    sb.Append(sDetail(12).ToString & vbCrLf)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_SL_ORD.dat", sb.ToString, True)
        End If

        'INST BOARD ORDERS
        sb = New StringBuilder
        ' This overload also empties the instrument pending file, which the client-code overload
        ' leaves alone.
        FileName = Init.PathStr & "\DL_PEND_INST_ORD.dat"
        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' The guard makes sure field 12, the highest index read, exists; the record is the
                ' same 12-field instrument layout used by UpdatePendOrder.
                If sDetail.Length > 12 Then
                    sb.Append(sDetail(0).ToString & "|")
                    sb.Append(sDetail(1).ToString & "|")
                    sb.Append(sDetail(2).ToString & "|")
                    sb.Append(sDetail(3).ToString & "|")
                    sb.Append(RetReasonId.ToString.Trim & "|")
                    sb.Append(sDetail(4).ToString & "|")
                    sb.Append(sDetail(5).ToString & "|")
                    sb.Append(sDetail(8).ToString & "|")
                    sb.Append(sDetail(11).ToString & "|")
                    sb.Append(sDetail(6).ToString & "|")
                    sb.Append(sDetail(9).ToString & "|")
                    sb.Append(sDetail(12).ToString & vbCrLf)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_INST_ORD.dat", sb.ToString, True)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Moves only the order and stop-loss pending lines that belong to ClientCode; the instrument
    ''' pending file is not read, and the result is always True. A call with two arguments resolves
    ''' to this overload, while zero or one Integer resolves to the optional one above.
    ''' </summary>
    Function UpdateAllPendOrders(ByVal ClientCode As String, ByVal RetReasonId As Integer) As Boolean
        Dim sb As New StringBuilder
        Dim FileName As String = Init.PathStr & "\DL_PEND_ORD.dat"
        Dim sReadLine As String
        Dim sDetail(), st As String
        Dim mReadFile As StreamReader
        Dim mWriteFile As StreamWriter
        Dim dir As String = Init.PathStr & "\tmp.seldarex"
        Dim filepath As String = Init.PathStr & "\DL_RET_ORD.dat"
        Dim filepathtmp As String = Init.PathStr & "\tmp.seldarex"
        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' Client code is field 9 in order lines but field 11 in stop-loss lines;
                ' UpdateSLOrder keeps this in step by writing stop-loss field 11 into order index
                ' 9. Every line needs 10 fields to be tested, and a matched line needs 13.
                If sDetail(9) <> ClientCode Then
                    st = Replace(sReadLine, vbCrLf, "")
                    mWriteFile.WriteLine(st)
                Else
                    sb.Append(sDetail(0).ToString & "|")
                    sb.Append(sDetail(1).ToString & "|")
                    sb.Append(sDetail(2).ToString & "|")
                    sb.Append(sDetail(3).ToString & "|")
                    sb.Append(RetReasonId.ToString.Trim & "|")
                    sb.Append(sDetail(8).ToString & "|")
                    sb.Append(sDetail(4).ToString & "|")
                    sb.Append(sDetail(10).ToString & "|")
                    sb.Append(sDetail(5).ToString & "|")
                    sb.Append(sDetail(6).ToString & "|")
                    sb.Append(sDetail(7).ToString & "|")
                    sb.Append(sDetail(9).ToString & "|")
                    sb.Append(sDetail(12).ToString & vbCrLf)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_ORD.dat", sb.ToString, True)
        End If

        sb = New StringBuilder
        FileName = Init.PathStr & "\DL_PEND_SL_ORD.dat"


        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' Stop-loss lines need at least 12 fields for this test, and a matched one needs
                ' 13.
                If sDetail(11) <> ClientCode Then
                    st = Replace(sReadLine, vbCrLf, "")
                    mWriteFile.WriteLine(st)
                Else
                    sb.Append(sDetail(0).ToString & "|")
                    sb.Append(sDetail(1).ToString & "|")
                    sb.Append(sDetail(2).ToString & "|")
                    sb.Append(sDetail(3).ToString & "|")
                    sb.Append(sDetail(4).ToString & "|")
                    sb.Append(RetReasonId.ToString.Trim & "|")
                    sb.Append(sDetail(5).ToString & "|")
                    sb.Append(sDetail(6).ToString & "|")
                    sb.Append(sDetail(7).ToString & "|")
                    sb.Append(sDetail(8).ToString & "|")
                    sb.Append(sDetail(9).ToString & "|")
                    sb.Append(sDetail(10).ToString & "|")
                    sb.Append(sDetail(11).ToString & "|")
                    sb.Append(sDetail(12).ToString & vbCrLf)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_SL_ORD.dat", sb.ToString, True)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Promotes the stop-loss pending order with id tmpOrderId into the regular pending file with a
    ''' new quantity and price, and rewrites the instrument pending line with the same id in place.
    ''' There is no Return, so the caller gets Nothing.
    ''' </summary>
    Function UpdateSLOrder(ByVal tmpOrderId As String, ByVal NewPrice As Decimal, ByVal OrdQty As Integer)
        Dim FileName As String = Init.PathStr & "\DL_PEND_SL_ORD.dat"
        Dim FileName2 As String = Init.PathStr & "\DL_PEND_ORD.dat"
        'BOD
        Dim FileName3 As String = Init.PathStr & "\DL_PEND_INST_ORD.dat"
        Dim filepathtmp As String = Init.PathStr & "\tmp.seldarex"
        Dim sReadLine As String
        Dim sb As New StringBuilder
        Dim mReadFile As StreamReader
        Dim mWriteFile As StreamWriter
        Dim sDetail(), st As String
        'SL Orders
        If File.Exists(FileName) = True Then
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)
            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(filepathtmp)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' The order id is field 10 of a stop-loss line, compared as an exact string.
                If sDetail(10).ToString = tmpOrderId Then
                    ' Builds a 13-field order line: 0, 1, OrdQty, NewPrice, 6, 8, "S", 10, 5, 11,
                    ' 9, "N", 12, so the order id lands at index 7 and the client code at index 9.
                    ' For example, OrdQty 100 and NewPrice 12.5 give "…|100|12.5|…".
                    ' NewPrice.ToString follows the current culture, so the decimal separator
                    ' depends on machine settings.
                    st = sDetail(0).ToString & "|"
                    st &= sDetail(1).ToString & "|"
                    st &= OrdQty.ToString & "|"
                    st &= NewPrice.ToString & "|"
                    st &= sDetail(6).ToString & "|"
                    st &= sDetail(8).ToString & "|"
                    st &= "S|"
                    st &= sDetail(10).ToString & "|"
                    st &= sDetail(5).ToString & "|"
                    st &= sDetail(11).ToString & "|"
                    st &= sDetail(9).ToString & "|"
                    st &= "N|"
                    st &= sDetail(12).ToString & vbCrLf
                    sb.Append(st)
                Else
                    st = Replace(sReadLine, vbCrLf, "")
                    mWriteFile.WriteLine(st)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            ' The stop-loss pending file now holds only the lines that did not match.
            My.Computer.FileSystem.CopyFile(filepathtmp, FileName, True)
            ' Promoted lines are appended to the regular pending file, not to a return file, so
            ' they become ordinary pending orders.
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_PEND_ORD.dat", sb.ToString, True)
        End If
        sb = New StringBuilder
        ' The instrument pass runs whether or not the stop-loss file existed or matched anything.
        If File.Exists(FileName3) = True Then
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)
            mReadFile = New StreamReader(FileName3)
            mWriteFile = New StreamWriter(filepathtmp)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' In instrument lines the order id is field 8.
                If sDetail(8).ToString = tmpOrderId Then
                    ' The matched instrument line stays in the file: field 2 becomes NewPrice,
                    ' field 3 becomes "0" and field 11 becomes "S", with all other fields kept and
                    ' 13 fields in total.
                    sReadLine = sDetail(0).ToString & "|"
                    sReadLine &= sDetail(1).ToString & "|"
                    sReadLine &= NewPrice.ToString & "|"
                    sReadLine &= "0|"
                    sReadLine &= sDetail(4).ToString & "|"
                    sReadLine &= sDetail(5).ToString & "|"
                    sReadLine &= sDetail(6).ToString & "|"
                    sReadLine &= sDetail(7).ToString & "|"
                    sReadLine &= sDetail(8).ToString & "|"
                    sReadLine &= sDetail(9).ToString & "|"
                    sReadLine &= sDetail(10).ToString & "|"
                    sReadLine &= "S|"
                    sReadLine &= sDetail(12).ToString
                    mWriteFile.WriteLine(sReadLine)
                Else
                    st = Replace(sReadLine, vbCrLf, "")
                    mWriteFile.WriteLine(st)
                End If
                sReadLine = mReadFile.ReadLine
            End While


            mReadFile.Close()
            mWriteFile.Close()
            ' The copy back is what applies the in-place edit, since the edited line was written
            ' only to tmp.seldarex.
            My.Computer.FileSystem.CopyFile(filepathtmp, FileName3, True)
        End If

    End Function
    ''' <summary>
    ''' Moves the stop-loss pending order with id tmpOrderId into DL_RET_SL_ORD.dat with RetReasonId
    ''' and returns True, including when the file is missing or nothing matched.
    ''' </summary>
    Function UpdateSLRetOrder(ByVal tmpOrderId As String, ByVal NewPrice As Decimal, ByVal RetReasonId As Integer) As Boolean
        Dim FileName As String = Init.PathStr & "\DL_PEND_SL_ORD.dat"
        Dim filepath As String = Init.PathStr & "\DL_RET_SL_ORD.dat"
        Dim filepathtmp As String = Init.PathStr & "\tmp.seldarex"
        Dim sReadLine As String
        Dim sb As New StringBuilder
        Dim mReadFile As StreamReader
        Dim mWriteFile As StreamWriter
        If File.Exists(FileName) = True Then
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)
            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(filepathtmp)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                Dim sDetail() As String = sReadLine.Split("|")
                If sDetail(10).ToString = tmpOrderId Then
                    ' The 14-field record follows UpdatePendOrder's stop-loss layout with the
                    ' reason at index 5, but the slot for source field 7 gets "N". For example,
                    ' fields f0…f12 with reason 4 give f0|f1|f2|f3|f4|4|f5|f6|N|f8|f9|f10|f11|f12.
                    Dim st As String = sDetail(0).ToString & "|"
                    st &= sDetail(1).ToString & "|"
                    st &= sDetail(2).ToString & "|"
                    st &= sDetail(3).ToString & "|"
                    st &= sDetail(4).ToString & "|"
                    st &= RetReasonId.ToString & "|"
                    st &= sDetail(5).ToString & "|"
                    st &= sDetail(6).ToString & "|"
                    st &= "N|"
                    st &= sDetail(8).ToString & "|"
                    st &= sDetail(9).ToString & "|"
                    st &= sDetail(10).ToString & "|"
                    st &= sDetail(11).ToString & "|"
                    st &= sDetail(12).ToString & vbCrLf
                    sb.Append(st)
                Else
                    sReadLine = Replace(sReadLine, vbCrLf, "")
                    mWriteFile.WriteLine(sReadLine)
                End If
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            My.Computer.FileSystem.CopyFile(filepathtmp, FileName, True)
            ' Append mode creates the return file if needed; lines without a match leave it as it
            ' was.
            My.Computer.FileSystem.WriteAllText(filepath, sb.ToString, True)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Copies the button state onto the menu item, so changes made from either control end up in
    ''' both.
    ''' </summary>
    Private Sub ToolStripButton1_CheckedChanged(sender As Object, e As EventArgs) Handles ToolStripButton1.CheckedChanged

        PrintTradeOnlineToolStripMenuItem.Checked = ToolStripButton1.Checked
    End Sub

    ''' <summary>
    ''' Setting the button raises its CheckedChanged only when the value changes, and that handler
    ''' writes the same value back to the menu item. Setting Checked does not raise Click, so the
    ''' two handlers cannot loop.
    ''' </summary>
    Private Sub PrintTradeOnlineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrintTradeOnlineToolStripMenuItem.Click
        PrintTradeOnlineToolStripMenuItem.Checked = Not PrintTradeOnlineToolStripMenuItem.Checked
        ToolStripButton1.Checked = PrintTradeOnlineToolStripMenuItem.Checked
    End Sub

    ''' <summary>
    ''' Moves every line of all three pending files into the return files with ReasonId as the
    ''' reason, applying no series or client filter and no field-count guard. It always returns
    ''' Nothing.
    ''' </summary>
    Function UpdatePendOrder1631(ByVal ReasonId As String)

        Dim sb As New StringBuilder
        Dim FileName As String = Init.PathStr & "\DL_PEND_ORD.dat"
        Dim sReadLine As String
        Dim sDetail(), st As String
        Dim mReadFile As StreamReader
        Dim mWriteFile As StreamWriter
        Dim dir As String = Init.PathStr & "\tmp.seldarex"
        Dim filepath As String = Init.PathStr & "\DL_RET_ORD.dat"
        Dim filepathtmp As String = Init.PathStr & "\tmp.seldarex"
        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)
            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            ' Nothing is written to the scratch file in this method, so each pending file is empty
            ' after its copy back.
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' Every line must have at least 13 fields; a shorter or blank line throws on the
                ' index access before the copy back, so that pending file is not replaced.
                sb.Append(sDetail(0).ToString & "|")
                sb.Append(sDetail(1).ToString & "|")
                sb.Append(sDetail(2).ToString & "|")
                sb.Append(sDetail(3).ToString & "|")
                ' ReasonId is inserted as given, without trimming, so a value containing "|" would
                ' shift every later field.
                sb.Append(ReasonId & "|") 'ErrorId
                sb.Append(sDetail(8).ToString & "|")
                sb.Append(sDetail(4).ToString & "|")
                sb.Append(sDetail(10).ToString & "|")
                sb.Append(sDetail(5).ToString & "|")
                sb.Append(sDetail(6).ToString & "|")
                sb.Append(sDetail(7).ToString & "|")
                sb.Append(sDetail(9).ToString & "|")
                sb.Append(sDetail(12).ToString & vbCrLf)
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_ORD.dat", sb.ToString, True)
        End If

        sb = New StringBuilder
        FileName = Init.PathStr & "\DL_PEND_SL_ORD.dat"


        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' Stop-loss layout with the reason at index 5, the same as in UpdateAllPendOrders.
                sb.Append(sDetail(0).ToString & "|")
                sb.Append(sDetail(1).ToString & "|")
                sb.Append(sDetail(2).ToString & "|")
                sb.Append(sDetail(3).ToString & "|")
                sb.Append(sDetail(4).ToString & "|")
                sb.Append(ReasonId & "|") ' ErrorId
                sb.Append(sDetail(5).ToString & "|")
                sb.Append(sDetail(6).ToString & "|")
                sb.Append(sDetail(7).ToString & "|")
                sb.Append(sDetail(8).ToString & "|")
                sb.Append(sDetail(9).ToString & "|")
                sb.Append(sDetail(10).ToString & "|")
                sb.Append(sDetail(11).ToString & "|")
                sb.Append(sDetail(12).ToString & vbCrLf)
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_SL_ORD.dat", sb.ToString, True)
        End If

        'BOD
        sb = New StringBuilder
        FileName = Init.PathStr & "\DL_PEND_INST_ORD.dat"
        If File.Exists(FileName) = True Then

            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\tmp.seldarex", "", False)

            mReadFile = New StreamReader(FileName)
            mWriteFile = New StreamWriter(Init.PathStr & "\tmp.seldarex", False)
            sReadLine = mReadFile.ReadLine
            While sReadLine IsNot Nothing
                sDetail = sReadLine.Split("|")
                ' Instrument layout with 12 fields, dropping source fields 7 and 10.
                sb.Append(sDetail(0).ToString & "|")
                sb.Append(sDetail(1).ToString & "|")
                sb.Append(sDetail(2).ToString & "|")
                sb.Append(sDetail(3).ToString & "|")
                sb.Append(ReasonId & "|") 'ErrorId
                sb.Append(sDetail(4).ToString & "|")
                sb.Append(sDetail(5).ToString & "|")
                sb.Append(sDetail(8).ToString & "|")
                sb.Append(sDetail(11).ToString & "|")
                sb.Append(sDetail(6).ToString & "|")
                sb.Append(sDetail(9).ToString & "|")
                sb.Append(sDetail(12).ToString & vbCrLf)
                sReadLine = mReadFile.ReadLine
            End While
            mReadFile.Close()
            mWriteFile.Close()
            File.Copy(dir, FileName, True)
            ' Every instrument line read above ends up here, appended after any existing return
            ' records.
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_INST_ORD.dat", sb.ToString, True)
        End If

        Return Nothing
    End Function

End Class
