' Stand-in for the FarPoint Spread export and print parts: an Excel workbook (SpreadsheetML XML),
' delimited text, HTML and XML files of a sheet's cells, and printing a sheet (to a printer or
' preview drawn on page images that needs no printer, or to a PDF file) with the PrintInfo it holds.

Namespace FarPoint.Excel

    ''' <summary>Reads workbooks into a grid; the program only imports the name.</summary>
    Public NotInheritable Class ExcelImporter
        Private Sub New()
        End Sub
    End Class

End Namespace

Namespace FarPoint.Win.Spread

    Public Enum PdfWriteMode
        [New]
        Append
    End Enum

    Public Enum PdfWriteTo
        File
        Stream
    End Enum

    Public Enum PrintOrientation
        Auto
        Portrait
        Landscape
    End Enum

    ''' <summary>Page margins in hundredths of an inch.</summary>
    Public Class PrintMargin
        Public Property Left As Integer = 50
        Public Property Top As Integer = 50
        Public Property Right As Integer = 50
        Public Property Bottom As Integer = 50
        Public Property Header As Integer
        Public Property Footer As Integer
    End Class

    ''' <summary>
    ''' What to print of a sheet and how: the block of cells (-1 for all), the page header with its
    ''' /l /c /r /p /n codes, orientation, margins, preview, or a PDF file instead of a printer.
    ''' </summary>
    Public Class PrintInfo
        Public Property ColStart As Integer = -1
        Public Property ColEnd As Integer = -1
        Public Property RowStart As Integer = -1
        Public Property RowEnd As Integer = -1
        Public Property Header As String = ""
        Public Property Orientation As PrintOrientation
        Public Property Margin As PrintMargin = New PrintMargin
        Public Property Preview As Boolean
        Public Property PrintToPdf As Boolean
        Public Property PdfWriteMode As PdfWriteMode
        Public Property PdfWriteTo As PdfWriteTo
        Public Property PdfFileName As String
    End Class

    ''' <summary>Writes a sheet's shown cells as an XML file: one row element per row, one element per column.</summary>
    Public NotInheritable Class fileXMLExport
        Public Enum Flags
            None
            Formatted
        End Enum

        Private Sub New()
        End Sub

        Public Shared Sub ExportToXML(ByVal sheet As SheetView, ByVal fileName As String, ByVal rootElement As String, ByVal rowElement As String, ByVal flags As Flags)
            Dim settings As New Xml.XmlWriterSettings With {.Indent = (flags = Flags.Formatted)}
            Dim names As New List(Of String)
            For c As Integer = 0 To sheet.ColumnCount - 1
                names.Add(Xml.XmlConvert.EncodeLocalName(If(sheet.Columns(c).Label.Trim = "", "Column" & (c + 1), sheet.Columns(c).Label.Trim)))
            Next
            Using w As Xml.XmlWriter = Xml.XmlWriter.Create(fileName, settings)
                w.WriteStartElement(Xml.XmlConvert.EncodeLocalName(rootElement))
                For Each r As Integer In sheet.ExportRows(False)
                    w.WriteStartElement(Xml.XmlConvert.EncodeLocalName(rowElement))
                    For c As Integer = 0 To sheet.ColumnCount - 1
                        If sheet.Columns(c).Visible Then w.WriteElementString(names(c), sheet.GetText(r, c))
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End Using
        End Sub
    End Class

    Partial Public Class SheetView

        ''' <summary>The rows an export writes: every row, or only those no filter hides.</summary>
        Friend Function ExportRows(ByVal allRows As Boolean) As List(Of Integer)
            Dim list As New List(Of Integer)
            For r As Integer = 0 To RowCount - 1
                Dim row As Row = RowList.Items(r)
                If allRows OrElse (row._visible AndAlso Not row.FilteredOut) Then list.Add(r)
            Next
            Return list
        End Function

        Friend Function ExportColumns() As List(Of Integer)
            Dim list As New List(Of Integer)
            For c As Integer = 0 To ColumnCount - 1
                If ColumnList.Items(c)._visible Then list.Add(c)
            Next
            Return list
        End Function

        ''' <summary>
        ''' Writes the cells as delimited text: with includeHeaders, the column header rows first.
        ''' A cell holding the column or row delimiter is quoted; with ForceCellDelimiter every cell
        ''' is wrapped in cellDelimiter.
        ''' </summary>
        Public Function SaveTextFile(ByVal fileName As String, ByVal textFileFlags As TextFileFlags, ByVal includeHeaders As IncludeHeaders,
                                     ByVal rowDelimiter As String, ByVal columnDelimiter As String, ByVal cellDelimiter As String) As Boolean
            Dim sb As New StringBuilder
            Dim cols As List(Of Integer) = ExportColumns()
            Dim quote As Func(Of String, String) =
                Function(t)
                    If (textFileFlags And TextFileFlags.ForceCellDelimiter) <> 0 Then Return cellDelimiter & t & cellDelimiter
                    If t.Contains(columnDelimiter) OrElse t.Contains(rowDelimiter) OrElse t.Contains("""") Then Return """" & t.Replace("""", """""") & """"
                    Return t
                End Function
            If includeHeaders <> IncludeHeaders.None Then
                For r As Integer = 0 To ColumnHeader.RowCount - 1
                    Dim hr As Integer = r
                    sb.Append(String.Join(columnDelimiter, cols.Select(Function(c) quote(ColumnHeader.Area.GetText(hr, c))))).Append(rowDelimiter)
                Next
            End If
            For Each r As Integer In ExportRows(False)
                sb.Append(String.Join(columnDelimiter, cols.Select(Function(c) quote(GetText(r, c))))).Append(rowDelimiter)
            Next
            File.WriteAllText(fileName, sb.ToString)
            Return True
        End Function

        ''' <summary>Writes the column headers and cells as an HTML table.</summary>
        Public Function SaveHtml(ByVal fileName As String) As Boolean
            Dim enc As Func(Of String, String) = Function(t) Net.WebUtility.HtmlEncode(t)
            Dim cols As List(Of Integer) = ExportColumns()
            Dim sb As New StringBuilder
            sb.AppendLine("<html><head><meta charset=""utf-8""><title>" & enc(SheetName) & "</title></head><body>")
            sb.AppendLine("<table border=""1"" cellspacing=""0"" cellpadding=""2"">")
            For r As Integer = 0 To ColumnHeader.RowCount - 1
                sb.Append("<tr>")
                For Each c As Integer In cols
                    sb.Append("<th>").Append(enc(ColumnHeader.Area.GetText(r, c))).Append("</th>")
                Next
                sb.AppendLine("</tr>")
            Next
            For Each r As Integer In ExportRows(False)
                sb.Append("<tr>")
                For Each c As Integer In cols
                    Dim align As String = If(IsRightAligned(r, c), " align=""right""", "")
                    sb.Append("<td").Append(align).Append(">").Append(enc(GetText(r, c))).Append("</td>")
                Next
                sb.AppendLine("</tr>")
            Next
            sb.AppendLine("</table></body></html>")
            File.WriteAllText(fileName, sb.ToString)
            Return True
        End Function

        Friend Function IsRightAligned(ByVal r As Integer, ByVal c As Integer) As Boolean
            Dim st As StyleInfo = DataArea.GetStyle(r, c)
            If st.HorizontalAlignment = CellHorizontalAlignment.Right Then Return True
            If st.HorizontalAlignment <> CellHorizontalAlignment.General Then Return False
            Dim ct As CellType.BaseCellType = TryCast(st.CellType, CellType.BaseCellType)
            If ct IsNot Nothing Then Return ct.DefaultAlignment = CellHorizontalAlignment.Right
            Dim v As Object = DataArea.GetValue(r, c)
            Return v IsNot Nothing AndAlso IsNumeric(v) AndAlso Not TypeOf v Is String
        End Function
    End Class

    Partial Public Class FpSpread

        Public Function SaveExcel(ByVal fileName As String) As Boolean
            Return SaveExcel(fileName, FarPoint.Excel.ExcelSaveFlags.NoFlagsSet)
        End Function

        ''' <summary>
        ''' Writes every sheet as a worksheet of an Excel workbook (SpreadsheetML 2003 XML). Numbers
        ''' and dates keep their type. SaveCustomColumnHeaders writes the column headers first;
        ''' SaveAsFiltered leaves out the rows a filter hides.
        ''' </summary>
        Public Function SaveExcel(ByVal fileName As String, ByVal flags As FarPoint.Excel.ExcelSaveFlags) As Boolean
            ' Unlike FarPoint Spread, whose SaveExcel writes a binary Excel workbook, this stub
            ' writes SpreadsheetML XML text whatever the file name's extension. It keeps only the
            ' values, column widths, header text and the bold and short-date styles. NoFormulas
            ' and every flag other than SaveCustomColumnHeaders and SaveAsFiltered have no effect,
            ' because cell values, never formulas, are what gets written.
            Dim headers As Boolean = (flags And FarPoint.Excel.ExcelSaveFlags.SaveCustomColumnHeaders) <> 0
            Dim filtered As Boolean = (flags And FarPoint.Excel.ExcelSaveFlags.SaveAsFiltered) <> 0
            Dim settings As New Xml.XmlWriterSettings With {.Indent = True}
            Const ss As String = "urn:schemas-microsoft-com:office:spreadsheet"
            Using w As Xml.XmlWriter = Xml.XmlWriter.Create(fileName, settings)
                w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                w.WriteStartElement("Workbook", ss)
                w.WriteAttributeString("xmlns", "ss", Nothing, ss)
                w.WriteStartElement("Styles", ss)
                w.WriteStartElement("Style", ss) : w.WriteAttributeString("ss", "ID", ss, "hdr")
                w.WriteStartElement("Font", ss) : w.WriteAttributeString("ss", "Bold", ss, "1") : w.WriteEndElement()
                w.WriteEndElement()
                w.WriteStartElement("Style", ss) : w.WriteAttributeString("ss", "ID", ss, "date")
                w.WriteStartElement("NumberFormat", ss) : w.WriteAttributeString("ss", "Format", ss, "Short Date") : w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndElement()
                Dim n As Integer = 0
                For Each s As SheetView In _sheets
                    n += 1
                    w.WriteStartElement("Worksheet", ss)
                    w.WriteAttributeString("ss", "Name", ss, If(String.IsNullOrEmpty(s.SheetName), "Sheet" & n, s.SheetName))
                    w.WriteStartElement("Table", ss)
                    Dim cols As List(Of Integer) = s.ExportColumns()
                    For Each c As Integer In cols
                        w.WriteStartElement("Column", ss)
                        w.WriteAttributeString("ss", "Width", ss, CInt(s.Columns(c).Width * 0.75).ToString)
                        w.WriteEndElement()
                    Next
                    If headers Then
                        For r As Integer = 0 To s.ColumnHeader.RowCount - 1
                            w.WriteStartElement("Row", ss)
                            For Each c As Integer In cols
                                WriteExcelCell(w, ss, s.ColumnHeader.Area.GetText(r, c), "hdr")
                            Next
                            w.WriteEndElement()
                        Next
                    End If
                    For Each r As Integer In s.ExportRows(Not filtered)
                        w.WriteStartElement("Row", ss)
                        For Each c As Integer In cols
                            Dim v As Object = s.DataArea.GetValue(r, c)
                            Dim ct As CellType.BaseCellType = s.DataArea.GetCellType(r, c)
                            If TypeOf v Is DateTime AndAlso ct Is Nothing Then
                                WriteExcelCell(w, ss, v, "date")
                            ElseIf v IsNot Nothing AndAlso IsNumeric(v) AndAlso Not TypeOf v Is String AndAlso Not TypeOf v Is Boolean AndAlso
                                   (ct Is Nothing OrElse TypeOf ct Is CellType.NumberCellType OrElse TypeOf ct Is CellType.GeneralCellType) Then
                                WriteExcelCell(w, ss, Convert.ToDouble(v), Nothing)
                            Else
                                WriteExcelCell(w, ss, s.GetText(r, c), Nothing)
                            End If
                        Next
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End Using
            Return True
        End Function

        Private Shared Sub WriteExcelCell(ByVal w As Xml.XmlWriter, ByVal ss As String, ByVal value As Object, ByVal style As String)
            w.WriteStartElement("Cell", ss)
            If style IsNot Nothing Then w.WriteAttributeString("ss", "StyleID", ss, style)
            w.WriteStartElement("Data", ss)
            If TypeOf value Is Double Then
                w.WriteAttributeString("ss", "Type", ss, "Number")
                w.WriteString(DirectCast(value, Double).ToString("R", Globalization.CultureInfo.InvariantCulture))
            ElseIf TypeOf value Is DateTime Then
                w.WriteAttributeString("ss", "Type", ss, "DateTime")
                w.WriteString(DirectCast(value, DateTime).ToString("yyyy-MM-ddTHH:mm:ss.fff"))
            Else
                w.WriteAttributeString("ss", "Type", ss, "String")
                w.WriteString(CStr(value))
            End If
            w.WriteEndElement()
            w.WriteEndElement()
        End Sub

        ''' <summary>Prints the given grid's sheet (see PrintSheet).</summary>
        Public Sub SafePrint(ByVal spread As FpSpread, ByVal sheetIndex As Integer)
            spread.PrintSheet(sheetIndex)
        End Sub

        ''' <summary>
        ''' Prints a sheet with its PrintInfo: to a PDF file when PrintToPdf is set, else to the
        ''' default printer, or to a print preview window when Preview is set.
        ''' </summary>
        Friend Sub PrintSheet(ByVal sheetIndex As Integer)
            If sheetIndex < 0 OrElse sheetIndex >= _sheets.Count Then Return
            Dim s As SheetView = _sheets(sheetIndex)
            Dim pi As PrintInfo = If(s.PrintInfo, New PrintInfo)
            If pi.PrintToPdf Then
                SheetPrinter.WritePdf(s, pi)
                Return
            End If
            Dim printer As New SheetPrinter(s, pi, Font)
            If pi.Preview Then
                Using dlg As New PagePreview(printer.DrawPages(pi))
                    dlg.ShowDialog(Me)
                End Using
                Return
            End If
            Using doc As New PrintDocument
                doc.DefaultPageSettings.Landscape = pi.Orientation = PrintOrientation.Landscape
                doc.DefaultPageSettings.Margins = New Margins(pi.Margin.Left, pi.Margin.Right, pi.Margin.Top, pi.Margin.Bottom)
                AddHandler doc.BeginPrint, Sub() printer.Page = 0
                AddHandler doc.PrintPage, AddressOf printer.PrintPage
                doc.Print()
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' The print preview: the pages SheetPrinter draws for the printer, drawn on page images
    ''' instead, one below the other. It needs no printer (a PrintDocument does, under Mono).
    ''' </summary>
    Friend Class PagePreview
        Inherits Form

        Public ReadOnly Pages As List(Of Bitmap)

        Public Sub New(ByVal pages As List(Of Bitmap))
            Me.Pages = pages
            Text = "Print Preview"
            Size = New Size(700, 800)
            StartPosition = FormStartPosition.CenterParent
            Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .BackColor = Color.Gray}
            For Each page As Bitmap In pages
                panel.Controls.Add(New PictureBox With {.Image = page, .SizeMode = PictureBoxSizeMode.Zoom, .Size = New Size(page.Width * 3 \ 4, page.Height * 3 \ 4), .Margin = New Padding(10)})
            Next
            Controls.Add(panel)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Pages.ForEach(Sub(p) p.Dispose())
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Lays a sheet's cells out on pages and draws them, on a printer page or in a PDF file.</summary>
    Friend Class SheetPrinter
        Private ReadOnly _sheet As SheetView
        Private ReadOnly _info As PrintInfo
        Private ReadOnly _font As Font
        Private ReadOnly _rows As List(Of Integer)
        Private ReadOnly _cols As List(Of Integer)
        Public Page As Integer
        Private _next As Integer

        Public Sub New(ByVal sheet As SheetView, ByVal info As PrintInfo, ByVal font As Font)
            _sheet = sheet : _info = info : _font = font
            Dim r0 As Integer = If(info.RowStart < 0, 0, info.RowStart)
            Dim r1 As Integer = If(info.RowEnd < 0, sheet.RowCount - 1, Math.Min(info.RowEnd, sheet.RowCount - 1))
            Dim c0 As Integer = If(info.ColStart < 0, 0, info.ColStart)
            Dim c1 As Integer = If(info.ColEnd < 0, sheet.ColumnCount - 1, Math.Min(info.ColEnd, sheet.ColumnCount - 1))
            _rows = sheet.ExportRows(False).Where(Function(r) r >= Math.Min(r0, r1) AndAlso r <= Math.Max(r0, r1)).ToList
            _cols = sheet.ExportColumns().Where(Function(c) c >= Math.Min(c0, c1) AndAlso c <= Math.Max(c0, c1)).ToList
        End Sub

        ''' <summary>The header text for a page: codes /l /c /r pick the part, /p is the page number, /n a new line.</summary>
        Friend Shared Function HeaderLines(ByVal header As String, ByVal page As Integer) As List(Of String())
            Dim lines As New List(Of String())
            Dim parts As String() = {"", "", ""}
            Dim part As Integer = 0
            Dim i As Integer = 0
            header = If(header, "")
            While i < header.Length
                Dim ch As Char = header(i)
                If ch = "/"c AndAlso i + 1 < header.Length Then
                    Dim code As Char = header(i + 1)
                    Select Case code
                        Case "l"c : part = 0 : i += 2 : Continue While
                        Case "c"c : part = 1 : i += 2 : Continue While
                        Case "r"c : part = 2 : i += 2 : Continue While
                        Case "p"c : parts(part) &= page.ToString : i += 2 : Continue While
                        Case "n"c
                            lines.Add(parts) : parts = {"", "", ""} : i += 2 : Continue While
                        ' Font codes after /f, a quoted /fn or /fz argument or a one-digit code
                        ' such as /fb1, are read past and dropped, so the header is always drawn
                        ' in the bold default font. FarPoint applies these codes to the header
                        ' text.
                        Case "f"c
                            If i + 2 < header.Length Then
                                Dim kind As Char = header(i + 2)
                                If (kind = "n"c OrElse kind = "z"c) AndAlso i + 3 < header.Length AndAlso header(i + 3) = """"c Then
                                    Dim close As Integer = header.IndexOf(""""c, i + 4)
                                    i = If(close < 0, header.Length, close + 1) : Continue While
                                End If
                                i += If(i + 3 < header.Length AndAlso Char.IsDigit(header(i + 3)), 4, 3) : Continue While
                            End If
                    End Select
                End If
                ' Any code not handled above, such as FarPoint's date and time codes, reaches this
                ' point as its slash and then its letter, so it prints as literal text instead of
                ' being replaced.
                parts(part) &= ch
                i += 1
            End While
            If parts.Any(Function(p) p <> "") Then lines.Add(parts)
            Return lines
        End Function

        ''' <summary>Column widths fitted into the page width.</summary>
        Private Function Widths(ByVal pageWidth As Single) As Single()
            Dim w As Single() = _cols.Select(Function(c) _sheet.Columns(c).Width).ToArray
            Dim total As Single = w.Sum
            If total > pageWidth AndAlso total > 0 Then
                For k As Integer = 0 To w.Length - 1
                    w(k) *= pageWidth / total
                Next
            End If
            Return w
        End Function

        Public Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Page += 1
            If Page = 1 Then _next = 0
            Dim g As Graphics = e.Graphics
            Dim m As Rectangle = e.MarginBounds
            Dim y As Single = m.Top
            Dim lineH As Single = _font.GetHeight(g) + 4
            Using bold As New Font(_font, FontStyle.Bold)
                For Each parts As String() In HeaderLines(_info.Header, Page)
                    Dim box As New RectangleF(m.Left, y, m.Width, lineH)
                    g.DrawString(parts(0), bold, Brushes.Black, box, New StringFormat With {.Alignment = StringAlignment.Near})
                    g.DrawString(parts(1), bold, Brushes.Black, box, New StringFormat With {.Alignment = StringAlignment.Center})
                    g.DrawString(parts(2), bold, Brushes.Black, box, New StringFormat With {.Alignment = StringAlignment.Far})
                    y += lineH
                Next
                y += 4
                Dim w As Single() = Widths(m.Width)
                Dim x As Single = m.Left
                For k As Integer = 0 To _cols.Count - 1
                    Dim cell As New RectangleF(x, y, w(k), lineH)
                    g.FillRectangle(Brushes.Gainsboro, cell)
                    g.DrawRectangle(Pens.Gray, cell.X, cell.Y, cell.Width, cell.Height)
                    g.DrawString(_sheet.Columns(_cols(k)).Label, bold, Brushes.Black, cell, New StringFormat(StringFormatFlags.NoWrap) With {.Trimming = StringTrimming.EllipsisCharacter, .LineAlignment = StringAlignment.Center})
                    x += w(k)
                Next
                y += lineH
                While _next < _rows.Count AndAlso y + lineH <= m.Bottom
                    x = m.Left
                    Dim r As Integer = _rows(_next)
                    For k As Integer = 0 To _cols.Count - 1
                        Dim cell As New RectangleF(x, y, w(k), lineH)
                        g.DrawRectangle(Pens.LightGray, cell.X, cell.Y, cell.Width, cell.Height)
                        Dim f As New StringFormat(StringFormatFlags.NoWrap) With {.Trimming = StringTrimming.EllipsisCharacter, .LineAlignment = StringAlignment.Center,
                                                                                  .Alignment = If(_sheet.IsRightAligned(r, _cols(k)), StringAlignment.Far, StringAlignment.Near)}
                        g.DrawString(_sheet.GetText(r, _cols(k)), _font, Brushes.Black, cell, f)
                        x += w(k)
                    Next
                    y += lineH
                    _next += 1
                End While
            End Using
            e.HasMorePages = _next < _rows.Count
        End Sub

        ''' <summary>
        ''' The pages as PrintPage draws them on A4 paper, one image a page at 100 dots an inch, the
        ''' printer's hundredths of an inch.
        ''' </summary>
        Friend Function DrawPages(ByVal info As PrintInfo) As List(Of Bitmap)
            Dim landscape As Boolean = info.Orientation = PrintOrientation.Landscape
            Dim paper As New Rectangle(0, 0, If(landscape, 1169, 827), If(landscape, 827, 1169))
            Dim bounds As New Rectangle(info.Margin.Left, info.Margin.Top, paper.Width - info.Margin.Left - info.Margin.Right, paper.Height - info.Margin.Top - info.Margin.Bottom)
            Dim pages As New List(Of Bitmap)
            Page = 0
            Do
                Dim image As New Bitmap(paper.Width, paper.Height)
                image.SetResolution(100, 100)
                Dim e As PrintPageEventArgs
                Using g As Graphics = Graphics.FromImage(image)
                    g.Clear(Color.White)
                    e = New PrintPageEventArgs(g, bounds, paper, Nothing)
                    PrintPage(Me, e)
                End Using
                pages.Add(image)
                If Not e.HasMorePages Then Return pages
            Loop
        End Function

        ''' <summary>Writes the sheet's cells as a PDF file of text pages (Helvetica, with the header on each page).</summary>
        Friend Shared Sub WritePdf(ByVal sheet As SheetView, ByVal info As PrintInfo)
            ' This stub's PDF holds only the header and the cells' text, in Helvetica at a fixed 8
            ' points, each cell cut to an estimated column width, with one rule under the column
            ' labels. FarPoint's PDF output draws the sheet as it prints, with its grid lines,
            ' fonts and colours.
            Dim p As New SheetPrinter(sheet, info, Control.DefaultFont)
            Dim landscape As Boolean = info.Orientation = PrintOrientation.Landscape
            Dim pageW As Single = If(landscape, 842, 595), pageH As Single = If(landscape, 595, 842)
            Dim ml As Single = info.Margin.Left * 0.72F, mt As Single = info.Margin.Top * 0.72F
            Dim mr As Single = info.Margin.Right * 0.72F, mb As Single = info.Margin.Bottom * 0.72F
            Const size As Single = 8, lineH As Single = 12
            Dim w As Single() = p.Widths((pageW - ml - mr) / 0.75F).Select(Function(x) x * 0.75F).ToArray
            Dim pages As New List(Of String)
            Dim nextRow As Integer = 0
            Do
                Dim sb As New StringBuilder
                Dim y As Single = pageH - mt
                Dim pageNo As Integer = pages.Count + 1
                For Each parts As String() In HeaderLines(info.Header, pageNo)
                    y -= lineH
                    PdfText(sb, "F2", size + 1, ml, y, parts(0))
                    PdfText(sb, "F2", size + 1, ml + (pageW - ml - mr - PdfWidth(parts(1), size + 1)) / 2, y, parts(1))
                    PdfText(sb, "F2", size + 1, pageW - mr - PdfWidth(parts(2), size + 1), y, parts(2))
                Next
                y -= lineH + 4
                Dim x As Single = ml
                For k As Integer = 0 To p._cols.Count - 1
                    PdfText(sb, "F2", size, x + 2, y, Fit(sheet.Columns(p._cols(k)).Label, w(k) - 4, size))
                    x += w(k)
                Next
                sb.AppendFormat(Globalization.CultureInfo.InvariantCulture, "{0} {1} m {2} {1} l S" & vbLf, ml, y - 3, x)
                While nextRow < p._rows.Count AndAlso y - lineH > mb
                    y -= lineH
                    x = ml
                    Dim r As Integer = p._rows(nextRow)
                    For k As Integer = 0 To p._cols.Count - 1
                        Dim t As String = Fit(sheet.GetText(r, p._cols(k)), w(k) - 4, size)
                        Dim tx As Single = If(sheet.IsRightAligned(r, p._cols(k)), x + w(k) - 2 - PdfWidth(t, size), x + 2)
                        PdfText(sb, "F1", size, tx, y, t)
                        x += w(k)
                    Next
                    nextRow += 1
                End While
                pages.Add(sb.ToString)
            Loop While nextRow < p._rows.Count
            SavePdf(info.PdfFileName, pages, pageW, pageH)
        End Sub

        ''' <summary>An estimate of Helvetica's text width: half the font size a character.</summary>
        Private Shared Function PdfWidth(ByVal t As String, ByVal size As Single) As Single
            Return If(t, "").Length * size * 0.5F
        End Function

        Private Shared Function Fit(ByVal t As String, ByVal width As Single, ByVal size As Single) As String
            Dim max As Integer = Math.Max(0, CInt(Math.Floor(width / (size * 0.5F))))
            Return If(t.Length > max, t.Substring(0, max), t)
        End Function

        Private Shared Sub PdfText(ByVal sb As StringBuilder, ByVal font As String, ByVal size As Single, ByVal x As Single, ByVal y As Single, ByVal t As String)
            If String.IsNullOrEmpty(t) Then Return
            Dim esc As String = t.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
            sb.AppendFormat(Globalization.CultureInfo.InvariantCulture, "BT /{0} {1} Tf {2:0.##} {3:0.##} Td ({4}) Tj ET" & vbLf, font, size, x, y, esc)
        End Sub

        Private Shared Sub SavePdf(ByVal fileName As String, ByVal pages As List(Of String), ByVal pageW As Single, ByVal pageH As Single)
            Dim enc As Encoding = Encoding.GetEncoding(1252)
            Dim objects As New List(Of String)
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>")
            Dim kids As String = String.Join(" ", Enumerable.Range(0, pages.Count).Select(Function(k) (5 + 2 * k) & " 0 R"))
            objects.Add("<< /Type /Pages /Kids [" & kids & "] /Count " & pages.Count & " >>")
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>")
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>")
            For k As Integer = 0 To pages.Count - 1
                objects.Add(String.Format(Globalization.CultureInfo.InvariantCulture,
                    "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0} {1}] /Resources << /Font << /F1 3 0 R /F2 4 0 R >> >> /Contents {2} 0 R >>", pageW, pageH, 6 + 2 * k))
                objects.Add("<< /Length " & enc.GetByteCount(pages(k)) & " >>" & vbLf & "stream" & vbLf & pages(k) & "endstream")
            Next
            Using fs As New FileStream(fileName, FileMode.Create)
                Dim offsets As New List(Of Long)
                Dim write As Action(Of String) = Sub(t)
                                                     Dim b As Byte() = enc.GetBytes(t)
                                                     fs.Write(b, 0, b.Length)
                                                 End Sub
                write("%PDF-1.4" & vbLf)
                For k As Integer = 0 To objects.Count - 1
                    offsets.Add(fs.Position)
                    write((k + 1) & " 0 obj" & vbLf & objects(k) & vbLf & "endobj" & vbLf)
                Next
                Dim xref As Long = fs.Position
                write("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each o As Long In offsets
                    write(o.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                write("trailer" & vbLf & "<< /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            End Using
        End Sub
    End Class

End Namespace
