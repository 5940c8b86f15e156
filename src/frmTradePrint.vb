''' <summary>
''' Builds a fixed-width text slip for one trade from the raw reply bytes in ReplyArr and sends it
''' to the printer. PrintTrade sets the report width and writes a title and the SetHeader column
''' block. It then decodes one trade row from fixed byte offsets and calls PDoc.Print, which raises
''' PrintPage once per page. PrintPage and PrintTrade share OutStr and intCurrentChar: the first
''' holds the whole text, the second marks where the next page resumes. ReplyArr must be filled
''' before PrintTrade runs.
''' </summary>
Public Class frmTradePrint
    ''' <summary>
    ''' Read at fixed offsets up to byte 78, so it must hold at least 79 bytes.
    ''' </summary>
    Public ReplyArr() As Byte

    Private RpLenght As Integer
    Private OutStr As String
    ''' <summary>
    ''' Index of the first character of OutStr not yet printed; it goes back to 0 after the last
    ''' page so a later print starts from the top.
    ''' </summary>
    Private intCurrentChar As Integer

    Private Sub PDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PDoc.PrintPage
        Dim intPrintHeight As Integer
        Dim intPrintWidth As Integer
        Dim intNumChars As Integer
        Dim intNumLines As Integer

        ' A fixed-pitch font keeps the space-padded columns aligned on paper.
        If Me.Font.Name <> "Courier New" OrElse Me.Font.Size <> 7 Then
            Me.Font = New Font("Courier New", 7)
        End If

        Try

            Dim TopMargin As Integer = 10
            Dim LeftMargin As Integer = 10
            Dim Footer As Integer = 50
            Dim Header As Integer = 50

            ' Height loses both header and footer bands, width only the left margin; a page 827
            ' wide and 1169 high gives 817 by 1069.
            intPrintHeight = PDoc.DefaultPageSettings.PaperSize.Height - Header - Footer

            intPrintWidth = PDoc.DefaultPageSettings.PaperSize.Width - LeftMargin

            If PDoc.DefaultPageSettings.Landscape Then
                Dim intTemp As Integer = intPrintHeight
                intPrintHeight = intPrintWidth
                intPrintWidth = intTemp
            End If

            e.PageSettings.PaperSize = New Drawing.Printing.PaperSize("A4", intPrintWidth, intPrintHeight)

            Dim intnumLinesPerPage As Integer

            intnumLinesPerPage = intPrintHeight / Me.Font.Height

            ' The text box starts 10 units from the left edge and 50 from the top.
            Dim rect As New RectangleF(TopMargin, Header, intPrintWidth, intPrintHeight)

            Dim format As New System.Drawing.StringFormat(StringFormatFlags.LineLimit)

            ' With LineLimit, intNumChars counts only the characters on whole lines that fit the
            ' area, so a clipped last line is carried to the next page.
            e.Graphics.MeasureString(OutStr.Substring(intCurrentChar), Font, New SizeF(intPrintWidth, intPrintHeight), format, intNumChars, intNumLines)

            e.Graphics.DrawString(OutStr.Substring(intCurrentChar), Font, Brushes.Black, rect, format)

            intCurrentChar += intNumChars

            ' Setting HasMorePages makes the print engine raise PrintPage again, continuing from
            ' the advanced offset.
            If intCurrentChar < OutStr.Length Then

                e.HasMorePages = True

            Else

                e.HasMorePages = False

                intCurrentChar = 0


            End If


        Catch ex As Exception
            ' After any error the page ends without HasMorePages set, so printing stops.
            MessageBox.Show("An error occurred while trying to load the document for Print Make sure you currently have access to a printer. A printer must be connected and accessible for Print Preview to work.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Column widths plus one separator space here match the data row built in PrintTrade.
    ''' </summary>
    Public Function SetHeader() As String
        Dim strRev As String = ""

        strRev = Utility.PadC(StrDup(70, "-"), RpLenght) & ControlChars.CrLf
        strRev &= ControlChars.CrLf
        strRev &= Utility.PadR("BOUGHT FROM", 80) & Utility.PadR("SOLD TO", 40) & ControlChars.CrLf

        strRev &= Utility.PadL("QTY.", 6) & Space(1)
        strRev &= Utility.PadL("Price", 10) & Space(1)
        strRev &= (Utility.PadR("Client", 12) & Space(1))
        strRev &= (Utility.PadR("OrdId", 16) & Space(1))
        strRev &= (Utility.PadR("SeriesCode", 10) & Space(1))

        strRev &= Utility.PadL("Qty.", 6) & Space(1)
        strRev &= Utility.PadL("Price", 10) & Space(1)
        strRev &= (Utility.PadR("Client", 12) & Space(1))
        strRev &= (Utility.PadR("OrdId", 16) & Space(1))
        strRev &= (Utility.PadR("TrdId Id ", 5) & Space(1))
        strRev &= (Utility.PadR("Time", 8) & ControlChars.CrLf)
        strRev &= StrDup(RpLenght, "-")
        Return strRev
    End Function

    Public Function PrintTrade()

        RpLenght = 120

        ' The title uses the test ids when connected to the test server and the default ids
        ' otherwise.
        OutStr = Utility.PadC("Trader Work Station Trade Slip for - " & IIf(Init.ServerType = Init.eCurrEvnt.TEST_SERVER, Init.TDef_Trad_Mem_Id & "/" & Init.TDef_Trade_Id, Init.Def_Trad_Mem_Id & "/" & Init.Def_Trade_Id) & " On " & DateTime.Today, RpLenght) & ControlChars.CrLf

        OutStr = OutStr & SetHeader() & ControlChars.CrLf

        ' Byte 78 chooses the side: "B" fills the left BOUGHT FROM columns and blanks the seller
        ' block, anything else blanks the left columns and fills the right.
        If System.Text.Encoding.UTF8.GetString(ReplyArr, 78, 1) = "B" Then

            OutStr &= Utility.PadL(Utility.GetNumber(ReplyArr, 34, 4).ToString.Trim, 6) & Space(1)

            ' The price is stored in hundredths, so 12345 prints as 123.45.
            OutStr &= Utility.PadL((Utility.GetNumber(ReplyArr, 38, 4) / 100).ToString("######0.00"), 10) & Space(1)
            OutStr &= Utility.PadR(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 58, 12)), 12) & Space(1)
            OutStr &= Utility.PadR(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 42, 16)), 16) & Space(1)

            OutStr &= Utility.PadR(Utility.GetSeriesCode(Utility.GetNumber(ReplyArr, 26, 4)), 10) & Space(1)

            ' Blanks of 7, 11, 13 and 17 equal the quantity, price, client and order id widths
            ' with their separators, leaving the other side empty.
            OutStr &= Space(7)
            OutStr &= Space(11)
            OutStr &= Space(13)
            OutStr &= Space(17)

            OutStr &= Utility.PadR(Utility.GetNumber(ReplyArr, 30, 4).ToString.Trim, 5) & Space(1)
            ' Mid is 1-based, so this keeps the 8 characters starting at position 12 of the
            ' formatted time.
            OutStr &= Utility.PadR(Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 70, 8), False), 12, 8), 8)
        Else

            OutStr &= Space(7)
            OutStr &= Space(11)
            OutStr &= Space(13)
            OutStr &= Space(17)

            ' The series code is written here too, so both branches place it in the same column.
            OutStr &= Utility.PadR(Utility.GetSeriesCode(Utility.GetNumber(ReplyArr, 26, 4)), 10) & Space(1)

            OutStr &= Utility.PadL(Utility.GetNumber(ReplyArr, 34, 4).ToString.Trim, 6) & Space(1)
            OutStr &= Utility.PadL((Utility.GetNumber(ReplyArr, 38, 4) / 100).ToString("######0.00"), 10) & Space(1)
            OutStr &= Utility.PadR(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 58, 12)), 12) & Space(1)
            OutStr &= Utility.PadR(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 42, 16)), 16) & Space(1)

            OutStr &= Utility.PadR(Utility.GetNumber(ReplyArr, 30, 4).ToString.Trim, 5) & Space(1)
            OutStr &= Utility.PadR(Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 70, 8), False), 12, 8), 8)

        End If

        ' Rendering happens in PrintPage, which draws OutStr page by page.
        PDoc.Print()

    End Function

End Class
