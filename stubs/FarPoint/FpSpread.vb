' Stand-in for the FarPoint Spread grid control (FpSpread): it draws its active sheet's headers
' and cells, scrolls, selects cells or rows, edits a cell with its cell type, maps keys through
' its input maps and raises the grid's events.

Namespace FarPoint.Win.Spread

    Public Class SheetViewCollection
        Inherits System.Collections.ObjectModel.Collection(Of SheetView)

        Private ReadOnly _owner As FpSpread

        Friend Sub New(ByVal owner As FpSpread)
            _owner = owner
        End Sub

        Public Sub AddRange(ByVal sheets As SheetView())
            For Each s As SheetView In sheets
                Add(s)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As SheetView)
            item.Owner = _owner
            MyBase.InsertItem(index, item)
            _owner.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).Owner = Nothing
            MyBase.RemoveItem(index)
            _owner.Invalidate()
        End Sub
    End Class

    Partial Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize

        Public Event CellClick As EventHandler(Of CellClickEventArgs)
        Public Event CellDoubleClick As EventHandler(Of CellClickEventArgs)
        Public Event EnterCell As EventHandler(Of EnterCellEventArgs)
        Public Event LeaveCell As EventHandler(Of LeaveCellEventArgs)
        Public Event EditModeOn As EventHandler
        Public Event EditModeOff As EventHandler
        Public Event EditChange As EventHandler(Of EditorNotifyEventArgs)
        Public Event ButtonClicked As EventHandler(Of EditorNotifyEventArgs)
        Public Event AutoFilteredColumn As EventHandler(Of AutoFilteredColumnEventArgs)

        Private ReadOnly _sheets As SheetViewCollection
        Private _activeSheetIndex As Integer
        Private ReadOnly _focusedMap As New InputMap
        Private ReadOnly _ancestorMap As InputMap = InputMap.CreateDefault
        Private ReadOnly _editingMap As InputMap = InputMap.CreateEditing
        Private ReadOnly _vScroll As New VScrollBar
        Private ReadOnly _hScroll As New HScrollBar
        Private ReadOnly _namedStyles As New NamedStyleCollection
        Private _borderStyle As BorderStyle = BorderStyle.Fixed3D
        Private _skin As SpreadSkin

        Public Sub New()
            _sheets = New SheetViewCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            TabStop = True
            _vScroll.Dock = DockStyle.Right
            _hScroll.Dock = DockStyle.Bottom
            _vScroll.Visible = False
            _hScroll.Visible = False
            AddHandler _vScroll.ValueChanged, AddressOf Scroll_ValueChanged
            AddHandler _hScroll.ValueChanged, AddressOf Scroll_ValueChanged
            Controls.Add(_vScroll)
            Controls.Add(_hScroll)
        End Sub

#Region " Properties "

        Public ReadOnly Property Sheets As SheetViewCollection
            Get
                Return _sheets
            End Get
        End Property

        Public Property ActiveSheetIndex As Integer
            Get
                Return _activeSheetIndex
            End Get
            Set(ByVal value As Integer)
                StopEditing(True)
                _activeSheetIndex = value
                Invalidate()
            End Set
        End Property

        Public Property ActiveSheet As SheetView
            Get
                If _activeSheetIndex < 0 OrElse _activeSheetIndex >= _sheets.Count Then Return Nothing
                Return _sheets(_activeSheetIndex)
            End Get
            Set(ByVal value As SheetView)
                ActiveSheetIndex = _sheets.IndexOf(value)
            End Set
        End Property

        ''' <summary>Binds the active sheet (see SheetView.DataSource).</summary>
        Public Property DataSource As Object
            Get
                Return If(ActiveSheet Is Nothing, Nothing, ActiveSheet.DataSource)
            End Get
            Set(ByVal value As Object)
                If ActiveSheet IsNot Nothing Then ActiveSheet.DataSource = value
            End Set
        End Property

        Public ReadOnly Property NamedStyles As NamedStyleCollection
            Get
                Return _namedStyles
            End Get
        End Property

        Public Property Skin As SpreadSkin
            Get
                Return _skin
            End Get
            Set(ByVal value As SpreadSkin)
                _skin = value
                If value IsNot Nothing Then value.Apply(Me)
            End Set
        End Property

        Public Property BorderStyle As BorderStyle
            Get
                Return _borderStyle
            End Get
            Set(ByVal value As BorderStyle)
                _borderStyle = value
                PerformLayout()
                Invalidate()
            End Set
        End Property

        Public Property ZoomFactor As Single
            Get
                Return If(ActiveSheet Is Nothing, 1.0F, ActiveSheet.ZoomFactor)
            End Get
            Set(ByVal value As Single)
                For Each s As SheetView In _sheets
                    s.ZoomFactor = value
                Next
            End Set
        End Property

        Public Property VerticalScrollBarPolicy As ScrollBarPolicy
            Get
                Return _vPolicy
            End Get
            Set(ByVal value As ScrollBarPolicy)
                _vPolicy = value : Invalidate()
            End Set
        End Property
        Private _vPolicy As ScrollBarPolicy

        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
            Get
                Return _hPolicy
            End Get
            Set(ByVal value As ScrollBarPolicy)
                _hPolicy = value : Invalidate()
            End Set
        End Property
        Private _hPolicy As ScrollBarPolicy

        ''' <summary>
        ''' Both split box policies are only stored here: nothing in this stub reads them, so no
        ''' split boxes are ever drawn or dragged, unlike Spread, which shows split boxes on its
        ''' scroll bars according to these policies.
        ''' </summary>
        Public Property RowSplitBoxPolicy As SplitBoxPolicy
        Public Property ColumnSplitBoxPolicy As SplitBoxPolicy
        ''' <summary>Editing started by typing (or F2) replaces the cell's text instead of adding to it.</summary>
        Public Property EditModeReplace As Boolean
        Public Property SelectionBlockOptions As SelectionBlockOptions = SelectionBlockOptions.Cells Or SelectionBlockOptions.Rows Or SelectionBlockOptions.Columns Or SelectionBlockOptions.Sheet
        Public Property RetainSelectionBlock As Boolean = True
        Public Property MoveActiveOnFocus As Boolean = True
        ''' <summary>
        ''' AllowRowMove and AllowColumnMove are only stored: the mouse handlers below never drag
        ''' headers, so rows and columns cannot be reordered here even when they are set, unlike
        ''' Spread, where these flags let the user drag a row or column header to a new place.
        ''' </summary>
        Public Property AllowRowMove As Boolean
        Public Property AllowColumnMove As Boolean
        ''' <summary>
        ''' TextTipAppearance is only stored and no tip is ever shown by this stub, whereas Spread
        ''' uses it to style the text tips it displays.
        ''' </summary>
        Public Property TextTipAppearance As TipAppearance
        Public Property FocusRenderer As Object = New DefaultFocusIndicatorRenderer(1)
        Public Property SelectionRenderer As ISelectionRenderer = New DefaultSelectionRenderer

        Public Function GetInputMap(ByVal mode As InputMapMode) As InputMap
            Return If(mode = InputMapMode.WhenFocused, _focusedMap, _ancestorMap)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ''' <summary>A sheet's cells changed: draw again (from any thread).</summary>
        Friend Sub SheetChanged(ByVal sheet As SheetView)
            If sheet IsNot ActiveSheet OrElse IsDisposed Then Return
            If InvokeRequired Then
                If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Invalidate))
            Else
                Invalidate()
            End If
        End Sub

#End Region

#Region " Layout "

        ''' <summary>A row or column on screen: its index, where it starts and how wide it is.</summary>
        Private Structure Slot
            Public Index As Integer
            Public Pos As Integer
            Public Size As Integer
        End Structure

        Private ReadOnly Property Zoom As Single
            Get
                Return If(ActiveSheet Is Nothing, 1.0F, ActiveSheet.ZoomFactor)
            End Get
        End Property

        Private Function Px(ByVal size As Single) As Integer
            Return CInt(Math.Round(size * Zoom))
        End Function

        Private ReadOnly Property BorderWidth As Integer
            Get
                Select Case _borderStyle
                    Case BorderStyle.None : Return 0
                    Case BorderStyle.FixedSingle : Return 1
                    Case Else : Return 2
                End Select
            End Get
        End Property

        ''' <summary>The area of the headers and cells, inside the border and the scroll bars.</summary>
        Private Function ViewRect() As Rectangle
            Dim b As Integer = BorderWidth
            Dim r As New Rectangle(b, b, ClientSize.Width - 2 * b, ClientSize.Height - 2 * b)
            If _vScroll.Visible Then r.Width -= _vScroll.Width
            If _hScroll.Visible Then r.Height -= _hScroll.Height
            Return r
        End Function

        Private Function ColumnHeaderHeight(ByVal s As SheetView) As Integer
            Return HeaderRowSlots(s, 0).Sum(Function(x) x.Size)
        End Function

        Private Function RowHeaderWidth(ByVal s As SheetView) As Integer
            Return RowHeaderSlots(s, 0).Sum(Function(x) x.Size)
        End Function

        Private Shared Function Shown(ByVal r As Row) As Boolean
            Return r._visible AndAlso Not r.FilteredOut
        End Function

        ''' <summary>The data rows on screen: the frozen ones, then those from TopRow down.</summary>
        Private Function RowSlots(ByVal s As SheetView, ByVal top As Integer, ByVal bottom As Integer) As List(Of Slot)
            Dim list As New List(Of Slot)
            Dim rows As List(Of Row) = s.RowList.Items
            Dim y As Integer = top
            Dim frozen As Integer = Math.Min(s.FrozenRowCount, rows.Count)
            For i As Integer = 0 To rows.Count - 1
                If i = frozen Then i = Math.Max(frozen, s.TopRow)
                If i >= rows.Count OrElse y >= bottom Then Exit For
                If Shown(rows(i)) Then
                    Dim h As Integer = Px(rows(i).Height)
                    list.Add(New Slot With {.Index = i, .Pos = y, .Size = h})
                    y += h
                End If
            Next
            Return list
        End Function

        Private Function ColumnSlots(ByVal s As SheetView, ByVal left As Integer, ByVal right As Integer) As List(Of Slot)
            Dim list As New List(Of Slot)
            Dim cols As List(Of Column) = s.ColumnList.Items
            Dim x As Integer = left
            Dim frozen As Integer = Math.Min(s.FrozenColumnCount, cols.Count)
            For i As Integer = 0 To cols.Count - 1
                If i = frozen Then i = Math.Max(frozen, s.LeftColumn)
                If i >= cols.Count OrElse x >= right Then Exit For
                If cols(i)._visible Then
                    Dim w As Integer = Px(cols(i).Width)
                    list.Add(New Slot With {.Index = i, .Pos = x, .Size = w})
                    x += w
                End If
            Next
            Return list
        End Function

        Private Function RowHeaderSlots(ByVal s As SheetView, ByVal left As Integer) As List(Of Slot)
            Return HeaderSlots(s.RowHeader.Visible, s.RowHeader.Columns.Items, left)
        End Function

        Private Function HeaderRowSlots(ByVal s As SheetView, ByVal top As Integer) As List(Of Slot)
            Return HeaderSlots(s.ColumnHeader.Visible, s.ColumnHeader.Rows.Items, top)
        End Function

        ''' <summary>The header rows (or row header columns) on screen, from start on.</summary>
        Private Function HeaderSlots(ByVal visible As Boolean, ByVal items As IEnumerable(Of AxisBase), ByVal start As Integer) As List(Of Slot)
            Dim list As New List(Of Slot)
            If Not visible Then Return list
            Dim i As Integer = 0
            For Each a As AxisBase In items
                If a._visible Then
                    list.Add(New Slot With {.Index = i, .Pos = start, .Size = Px(a.Extent)})
                    start += Px(a.Extent)
                End If
                i += 1
            Next
            Return list
        End Function

        ''' <summary>The screen rectangle of a data cell, or Empty when it is not on screen.</summary>
        Friend Function CellRect(ByVal s As SheetView, ByVal row As Integer, ByVal column As Integer) As Rectangle
            Dim v As Rectangle = ViewRect()
            Dim top As Integer = v.Top + ColumnHeaderHeight(s)
            Dim left As Integer = v.Left + RowHeaderWidth(s)
            Dim rs As Slot = RowSlots(s, top, v.Bottom).FirstOrDefault(Function(x) x.Index = row)
            Dim cs As Slot = ColumnSlots(s, left, v.Right).FirstOrDefault(Function(x) x.Index = column)
            If rs.Size = 0 OrElse cs.Size = 0 Then Return Rectangle.Empty
            Return New Rectangle(cs.Pos, rs.Pos, cs.Size, rs.Size)
        End Function

        ''' <summary>What is under a point: area, row and column (-1 when none).</summary>
        Private Function HitTest(ByVal p As Point, ByRef area As AreaKind, ByRef row As Integer, ByRef column As Integer) As Boolean
            Dim s As SheetView = ActiveSheet
            row = -1 : column = -1 : area = AreaKind.Data
            If s Is Nothing Then Return False
            Dim v As Rectangle = ViewRect()
            If Not v.Contains(p) Then Return False
            Dim top As Integer = v.Top + ColumnHeaderHeight(s)
            Dim left As Integer = v.Left + RowHeaderWidth(s)
            If p.Y < top Then
                area = AreaKind.ColumnHeader
                For Each hs As Slot In HeaderRowSlots(s, v.Top)
                    If p.Y >= hs.Pos AndAlso p.Y < hs.Pos + hs.Size Then row = hs.Index
                Next
            Else
                For Each rs As Slot In RowSlots(s, top, v.Bottom)
                    If p.Y >= rs.Pos AndAlso p.Y < rs.Pos + rs.Size Then row = rs.Index
                Next
            End If
            If p.X < left Then
                If area = AreaKind.ColumnHeader Then Return False
                area = AreaKind.RowHeader
                For Each cs As Slot In RowHeaderSlots(s, v.Left)
                    If p.X >= cs.Pos AndAlso p.X < cs.Pos + cs.Size Then column = cs.Index
                Next
            Else
                For Each cs As Slot In ColumnSlots(s, left, v.Right)
                    If p.X >= cs.Pos AndAlso p.X < cs.Pos + cs.Size Then column = cs.Index
                Next
            End If
            Return row >= 0 AndAlso column >= 0
        End Function

        Private Sub UpdateScrollBars()
            Dim s As SheetView = ActiveSheet
            If s Is Nothing Then Return
            Dim rowCount As Integer = s.RowList.Items.Count
            Dim colCount As Integer = s.ColumnList.Items.Count
            Dim b As Integer = BorderWidth
            Dim avail As New Size(ClientSize.Width - 2 * b - RowHeaderWidth(s), ClientSize.Height - 2 * b - ColumnHeaderHeight(s))
            Dim totalH As Integer = 0, totalW As Integer = 0
            For Each r As Row In s.RowList.Items
                If Shown(r) Then totalH += Px(r.Height)
                If totalH > avail.Height * 2 Then Exit For
            Next
            For Each c As Column In s.ColumnList.Items
                If c._visible Then totalW += Px(c.Width)
            Next
            Dim needV As Boolean = totalH > avail.Height
            Dim needH As Boolean = totalW > avail.Width - If(needV, _vScroll.Width, 0)
            If needH AndAlso Not needV Then needV = totalH > avail.Height - _hScroll.Height
            Dim showV As Boolean = _vPolicy = ScrollBarPolicy.Always OrElse (_vPolicy = ScrollBarPolicy.AsNeeded AndAlso needV)
            Dim showH As Boolean = _hPolicy = ScrollBarPolicy.Always OrElse (_hPolicy = ScrollBarPolicy.AsNeeded AndAlso needH)
            If _vScroll.Visible <> showV Then _vScroll.Visible = showV
            If _hScroll.Visible <> showH Then _hScroll.Visible = showH
            Dim v As Rectangle = ViewRect()
            Dim rowsOnScreen As Integer = Math.Max(1, RowSlots(s, v.Top + ColumnHeaderHeight(s), v.Bottom).Count - s.FrozenRowCount)
            Dim colsOnScreen As Integer = Math.Max(1, ColumnSlots(s, v.Left + RowHeaderWidth(s), v.Right).Count - s.FrozenColumnCount)
            _updatingScroll = True
            SetScroll(_vScroll, Math.Min(s.FrozenRowCount, rowCount), Math.Max(0, rowCount - 1), rowsOnScreen, s.TopRow)
            SetScroll(_hScroll, Math.Min(s.FrozenColumnCount, colCount), Math.Max(0, colCount - 1), colsOnScreen, s.LeftColumn)
            _updatingScroll = False
        End Sub
        Private _updatingScroll As Boolean

        Private Shared Sub SetScroll(ByVal bar As ScrollBar, ByVal min As Integer, ByVal max As Integer, ByVal page As Integer, ByVal value As Integer)
            max = Math.Max(min, max)
            If bar.Minimum <> min Then bar.Minimum = min
            If bar.Maximum <> max Then bar.Maximum = max
            If bar.LargeChange <> page Then bar.LargeChange = page
            Dim v As Integer = Math.Max(min, Math.Min(value, Math.Max(min, max - page + 1)))
            If bar.Value <> v Then bar.Value = v
        End Sub

        Private Sub Scroll_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _updatingScroll OrElse ActiveSheet Is Nothing Then Return
            StopEditing(True)
            If sender Is _vScroll Then ActiveSheet.TopRow = _vScroll.Value Else ActiveSheet.LeftColumn = _hScroll.Value
            Invalidate()
        End Sub

        ''' <summary>Scrolls so the row is shown at the given place.</summary>
        Public Sub ShowRow(ByVal sheetIndex As Integer, ByVal row As Integer, ByVal position As VerticalPosition)
            If sheetIndex < 0 OrElse sheetIndex >= _sheets.Count Then Return
            Dim s As SheetView = _sheets(sheetIndex)
            If row < s.FrozenRowCount OrElse row >= s.RowCount Then Return
            Dim v As Rectangle = ViewRect()
            Dim avail As Integer = v.Height - ColumnHeaderHeight(s)
            For i As Integer = 0 To Math.Min(s.FrozenRowCount, s.RowList.Items.Count) - 1
                avail -= Px(s.RowList.Items(i).Height)
            Next
            Dim rowH As Integer = Px(s.RowList.Items(row).Height)
            Dim before As Integer
            Select Case position
                Case VerticalPosition.Top : before = 0
                Case VerticalPosition.Center : before = (avail - rowH) \ 2
                Case VerticalPosition.Bottom : before = avail - rowH
                Case Else
                    If row >= s.TopRow AndAlso RowSlots(s, v.Top + ColumnHeaderHeight(s), v.Bottom).Any(Function(x) x.Index = row AndAlso x.Pos + x.Size <= v.Bottom) Then Return
                    before = If(row < s.TopRow, 0, avail - rowH)
            End Select
            Dim top As Integer = row
            While top > s.FrozenRowCount AndAlso before > 0
                If Shown(s.RowList.Items(top - 1)) Then before -= Px(s.RowList.Items(top - 1).Height)
                If before < 0 Then Exit While
                top -= 1
            End While
            s.TopRow = top
            Invalidate()
        End Sub

        ''' <summary>
        ''' This is Friend here, so code outside the assembly cannot call it, unlike Spread, where
        ''' ShowColumn is public just as ShowRow is.
        ''' </summary>
        Friend Sub ShowColumn(ByVal sheetIndex As Integer, ByVal column As Integer, ByVal position As HorizontalPosition)
            If sheetIndex < 0 OrElse sheetIndex >= _sheets.Count Then Return
            Dim s As SheetView = _sheets(sheetIndex)
            If column < s.FrozenColumnCount OrElse column >= s.ColumnCount Then Return
            Dim v As Rectangle = ViewRect()
            If column >= s.LeftColumn AndAlso ColumnSlots(s, v.Left + RowHeaderWidth(s), v.Right).Any(Function(x) x.Index = column AndAlso x.Pos + x.Size <= v.Right) Then Return
            If column < s.LeftColumn OrElse position = HorizontalPosition.Left Then
                s.LeftColumn = column
            Else
                Dim avail As Integer = v.Width - RowHeaderWidth(s) - Px(s.ColumnList.Items(column).Width)
                If position = HorizontalPosition.Center Then avail \= 2
                Dim left As Integer = column
                While left > s.FrozenColumnCount AndAlso avail - Px(s.ColumnList.Items(left - 1).Width) >= 0
                    avail -= Px(s.ColumnList.Items(left - 1).Width)
                    left -= 1
                End While
                s.LeftColumn = left
            End If
            Invalidate()
        End Sub

        Public Sub ShowActiveCell(ByVal vertical As VerticalPosition, ByVal horizontal As HorizontalPosition)
            If ActiveSheet Is Nothing Then Return
            ShowRow(_activeSheetIndex, ActiveSheet.ActiveRowIndex, vertical)
            ShowColumn(_activeSheetIndex, ActiveSheet.ActiveColumnIndex, horizontal)
        End Sub

#End Region

#Region " Painting "

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim s As SheetView = ActiveSheet
            g.Clear(If(s Is Nothing, SystemColors.ControlDark, s.GrayAreaBackColor))
            If s IsNot Nothing Then
                s.EnsureSynced()
                UpdateScrollBars()
                PaintSheet(g, s)
            End If
            Select Case _borderStyle
                Case BorderStyle.FixedSingle
                    ControlPaint.DrawBorder(g, ClientRectangle, Color.DimGray, ButtonBorderStyle.Solid)
                Case BorderStyle.Fixed3D
                    ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Sunken)
            End Select
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintSheet(ByVal g As Graphics, ByVal s As SheetView)
            Dim v As Rectangle = ViewRect()
            Dim top As Integer = v.Top + ColumnHeaderHeight(s)
            Dim left As Integer = v.Left + RowHeaderWidth(s)
            Dim rows As List(Of Slot) = RowSlots(s, top, v.Bottom)
            Dim cols As List(Of Slot) = ColumnSlots(s, left, v.Right)
            Dim headerRows As List(Of Slot) = HeaderRowSlots(s, v.Top)
            Dim headerCols As List(Of Slot) = RowHeaderSlots(s, v.Left)
            g.SetClip(v)
            Dim rowSelect As Boolean = RowsSelect(s)
            Dim hLine As GridLine = s.HorizontalGridLine
            Dim vLine As GridLine = s.VerticalGridLine
            For Each rs As Slot In rows
                For Each cs As Slot In cols
                    Dim rect As New Rectangle(cs.Pos, rs.Pos, cs.Size, rs.Size)
                    Dim selected As Boolean = (s.IsSelected(rs.Index, cs.Index) OrElse (rowSelect AndAlso rs.Index = s.ActiveRowIndex)) AndAlso
                        Not (s.OperationMode = OperationMode.Normal AndAlso rs.Index = s.ActiveRowIndex AndAlso cs.Index = s.ActiveColumnIndex)
                    PaintCell(g, s, s.DataArea, rs.Index, cs.Index, rect, selected)
                    If hLine IsNot Nothing AndAlso hLine.Visible Then
                        Using p As New Pen(hLine.Color, hLine.Width)
                            g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
                        End Using
                    End If
                    If vLine IsNot Nothing AndAlso vLine.Visible Then
                        Using p As New Pen(vLine.Color, vLine.Width)
                            g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
                        End Using
                    End If
                Next
            Next
            ' The selection renderer paints over whole selected blocks.
            If s.SelectionStyle = SelectionStyles.SelectionRenderer OrElse s.SelectionStyle = SelectionStyles.Both Then
                If SelectionRenderer IsNot Nothing Then
                    For Each rs As Slot In rows
                        If cols.Count = 0 Then Exit For
                        Dim first As Integer = -1, last As Integer = -1
                        For Each cs As Slot In cols
                            If s.IsSelected(rs.Index, cs.Index) OrElse (rowSelect AndAlso rs.Index = s.ActiveRowIndex) Then
                                If first < 0 Then first = cs.Pos
                                last = cs.Pos + cs.Size
                            End If
                        Next
                        If first >= 0 Then SelectionRenderer.PaintSelection(g, first, rs.Pos, last - first, rs.Size)
                    Next
                End If
            End If
            ' Focus frame on the active cell.
            If ContainsFocus Then
                Dim fr As DefaultFocusIndicatorRenderer = TryCast(FocusRenderer, DefaultFocusIndicatorRenderer)
                For Each rs As Slot In rows
                    If rs.Index <> s.ActiveRowIndex Then Continue For
                    For Each cs As Slot In cols
                        If cs.Index = s.ActiveColumnIndex AndAlso fr IsNot Nothing Then fr.Paint(g, New Rectangle(cs.Pos, rs.Pos, cs.Size, rs.Size))
                    Next
                Next
            End If
            ' Column header rows, with spans.
            Dim hdr As CellArea = s.ColumnHeader.Area
            Dim covered As New HashSet(Of Long)
            For Each hs As Slot In headerRows
                For Each cs As Slot In cols
                    If covered.Contains(CLng(hs.Index) << 32 Or cs.Index) Then Continue For
                    Dim rect As New Rectangle(cs.Pos, hs.Pos, cs.Size, hs.Size)
                    Dim d As CellData = hdr.Data(hs.Index, cs.Index, False)
                    If d IsNot Nothing AndAlso (d.RowSpan > 1 OrElse d.ColumnSpan > 1) Then
                        rect = SpanRect(hs, cs, d, headerRows, cols)
                        For r As Integer = hs.Index To hs.Index + d.RowSpan - 1
                            For c As Integer = cs.Index To cs.Index + d.ColumnSpan - 1
                                covered.Add(CLng(r) << 32 Or c)
                            Next
                        Next
                    End If
                    PaintHeaderCell(g, s, hdr, hs.Index, cs.Index, rect, If(s.ColumnHeaderVerticalGridLine, s.ColumnHeader.VerticalGridLine))
                    If hs.Index = s.ColumnHeader.RowCount - 1 OrElse (d IsNot Nothing AndAlso hs.Index + d.RowSpan >= s.ColumnHeader.RowCount) Then
                        PaintHeaderMarks(g, s, cs.Index, rect)
                    End If
                Next
            Next
            ' Row headers and the corner.
            For Each rs As Slot In rows
                For Each cs As Slot In headerCols
                    PaintHeaderCell(g, s, s.RowHeader.Area, rs.Index, cs.Index, New Rectangle(cs.Pos, rs.Pos, cs.Size, rs.Size), s.RowHeader.VerticalGridLine)
                Next
            Next
            If headerRows.Count > 0 AndAlso headerCols.Count > 0 Then
                Dim corner As New Rectangle(v.Left, v.Top, left - v.Left, top - v.Top)
                Using b As New SolidBrush(If(s.SheetCornerStyle.BackColor.IsEmpty, SystemColors.Control, s.SheetCornerStyle.BackColor))
                    g.FillRectangle(b, corner)
                End Using
                Dim cornerType As GeneralCellType = TryCast(s.SheetCornerStyle.CellType, GeneralCellType)
                If cornerType IsNot Nothing AndAlso cornerType.BackgroundImage IsNot Nothing Then cornerType.BackgroundImage.Paint(g, corner)
                ControlPaint.DrawBorder(g, corner, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End If
            g.ResetClip()
        End Sub

        Private Shared Function SpanRect(ByVal hs As Slot, ByVal cs As Slot, ByVal d As CellData, ByVal rows As List(Of Slot), ByVal cols As List(Of Slot)) As Rectangle
            Dim right As Integer = cs.Pos + cs.Size, bottom As Integer = hs.Pos + hs.Size
            For Each c As Slot In cols
                If c.Index > cs.Index AndAlso c.Index < cs.Index + d.ColumnSpan Then right = Math.Max(right, c.Pos + c.Size)
            Next
            For Each r As Slot In rows
                If r.Index > hs.Index AndAlso r.Index < hs.Index + d.RowSpan Then bottom = Math.Max(bottom, r.Pos + r.Size)
            Next
            Return Rectangle.FromLTRB(cs.Pos, hs.Pos, right, bottom)
        End Function

        ''' <summary>True when a click picks whole rows (row mode, single select, or rows as the selection unit).</summary>
        Private Shared Function RowsSelect(ByVal s As SheetView) As Boolean
            Return s.SelectionUnit = SelectionUnit.Row OrElse s.OperationMode = OperationMode.RowMode OrElse
                   s.OperationMode = OperationMode.SingleSelect
        End Function

        Private Function CellFont(ByVal st As StyleInfo) As Font
            Return If(st.Font, Font)
        End Function

        Private Shared Function TextFormat(ByVal h As CellHorizontalAlignment, ByVal v As CellVerticalAlignment) As StringFormat
            Dim f As New StringFormat(StringFormatFlags.NoWrap)
            f.Trimming = StringTrimming.EllipsisCharacter
            f.Alignment = If(h = CellHorizontalAlignment.Right, StringAlignment.Far, If(h = CellHorizontalAlignment.Center, StringAlignment.Center, StringAlignment.Near))
            f.LineAlignment = If(v = CellVerticalAlignment.Top, StringAlignment.Near, If(v = CellVerticalAlignment.Bottom, StringAlignment.Far, StringAlignment.Center))
            Return f
        End Function

        Private Sub PaintCell(ByVal g As Graphics, ByVal s As SheetView, ByVal area As CellArea, ByVal row As Integer, ByVal column As Integer,
                              ByVal rect As Rectangle, ByVal selected As Boolean)
            Dim st As StyleInfo = area.GetStyle(row, column)
            Dim back As Color = If(st.BackColor.IsEmpty, SystemColors.Window, st.BackColor)
            Dim fore As Color = If(st.ForeColor.IsEmpty, SystemColors.WindowText, st.ForeColor)
            Dim colors As Boolean = s.SelectionStyle = SelectionStyles.SelectionColors OrElse s.SelectionStyle = SelectionStyles.Both
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rect)
            End Using
            If selected AndAlso colors AndAlso Not s.SelectionBackColor.IsEmpty Then
                Using b As New SolidBrush(s.SelectionBackColor)
                    g.FillRectangle(b, rect)
                End Using
                If Not s.SelectionForeColor.IsEmpty Then fore = s.SelectionForeColor
            End If
            Dim ct As BaseCellType = TryCast(st.CellType, BaseCellType)
            Dim value As Object = area.GetValue(row, column)
            Dim h As CellHorizontalAlignment = st.HorizontalAlignment
            If h = CellHorizontalAlignment.General Then
                h = If(ct IsNot Nothing, ct.DefaultAlignment, If(value IsNot Nothing AndAlso IsNumeric(value) AndAlso Not TypeOf value Is String, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left))
            End If
            Dim inner As Rectangle = Rectangle.Inflate(rect, -2, -1)
            Dim kind As EditKind = If(ct Is Nothing, EditKind.TextBox, ct.Kind)
            If kind = EditKind.CheckBox Then
                Dim sz As Integer = Math.Min(13, Math.Min(rect.Width, rect.Height) - 2)
                Dim x As Integer = If(h = CellHorizontalAlignment.Left, inner.Left, If(h = CellHorizontalAlignment.Right, inner.Right - sz, rect.Left + (rect.Width - sz) \ 2))
                ControlPaint.DrawCheckBox(g, x, rect.Top + (rect.Height - sz) \ 2, sz, sz,
                                          If(CheckBoxCellType.IsChecked(value), ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
                Return
            End If
            If kind = EditKind.Button Then
                Dim btn As Rectangle = Rectangle.Inflate(rect, -1, -1)
                Using b As New SolidBrush(DirectCast(ct, ButtonCellType).ButtonColor)
                    g.FillRectangle(b, btn)
                End Using
                ControlPaint.DrawBorder3D(g, btn, Border3DStyle.Raised)
                fore = SystemColors.ControlText
            End If
            Dim text As String = area.GetText(row, column)
            If _editor IsNot Nothing AndAlso s Is _editSheet AndAlso row = _editRow AndAlso column = _editCol Then Return
            If text <> "" Then
                Using b As New SolidBrush(fore), f As StringFormat = TextFormat(h, st.VerticalAlignment)
                    g.DrawString(text, ScaledFont(CellFont(st)), b, inner, f)
                End Using
            End If
        End Sub

        Private Sub PaintHeaderCell(ByVal g As Graphics, ByVal s As SheetView, ByVal area As CellArea, ByVal row As Integer, ByVal column As Integer,
                                    ByVal rect As Rectangle, ByVal line As GridLine)
            Dim st As StyleInfo = area.GetStyle(row, column)
            Dim back As Color = If(st.BackColor.IsEmpty, SystemColors.Control, st.BackColor)
            Dim fore As Color = If(st.ForeColor.IsEmpty, SystemColors.ControlText, st.ForeColor)
            Dim active As Boolean = If(area.Kind = AreaKind.RowHeader, row = s.ActiveRowIndex, column = s.ActiveColumnIndex)
            Dim r As EnhancedColumnHeaderRenderer = TryCast(st.Renderer, EnhancedColumnHeaderRenderer)
            If active AndAlso r IsNot Nothing AndAlso Not r.SelectedBackgroundColor.IsEmpty Then back = r.SelectedBackgroundColor
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rect)
            End Using
            Using p As New Pen(SystemColors.ControlDark)
                g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
            End Using
            If line Is Nothing OrElse line.Visible Then
                Using p As New Pen(If(line Is Nothing, SystemColors.ControlDark, line.Color), If(line Is Nothing, 1, line.Width))
                    g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
                End Using
            End If
            Dim h As CellHorizontalAlignment = st.HorizontalAlignment
            If h = CellHorizontalAlignment.General Then h = CellHorizontalAlignment.Center
            Dim text As String = area.GetText(row, column)
            If text <> "" Then
                Using b As New SolidBrush(fore), f As StringFormat = TextFormat(h, st.VerticalAlignment)
                    Dim gen As GeneralCellType = TryCast(st.CellType, GeneralCellType)
                    If gen Is Nothing OrElse gen.WordWrap Then f.FormatFlags = f.FormatFlags And Not StringFormatFlags.NoWrap
                    g.DrawString(text, ScaledFont(CellFont(st)), b, Rectangle.Inflate(rect, -2, -1), f)
                End Using
            End If
        End Sub

        ''' <summary>The sort arrow and the filter button of a column's lowest header cell.</summary>
        Private Sub PaintHeaderMarks(ByVal g As Graphics, ByVal s As SheetView, ByVal column As Integer, ByVal rect As Rectangle)
            Dim x As Integer = rect.Right - 4
            Dim c As Column = s.ColumnList.Items(column)
            If c._allowAutoFilter Then
                Dim fb As Rectangle = FilterButtonRect(rect)
                ControlPaint.DrawComboButton(g, fb, If(s.RowFilter.Criteria.ContainsKey(c), ButtonState.Pushed, ButtonState.Normal))
                x = fb.Left - 2
            End If
            If s.SortedColumn = column AndAlso s.SortKeys IsNot Nothing Then
                Dim cy As Integer = rect.Top + rect.Height \ 2
                Dim pts As Point() = If(s.SortedAscending,
                    {New Point(x - 8, cy + 2), New Point(x, cy + 2), New Point(x - 4, cy - 3)},
                    {New Point(x - 8, cy - 2), New Point(x, cy - 2), New Point(x - 4, cy + 3)})
                g.FillPolygon(Brushes.DimGray, pts)
            End If
        End Sub

        Private Shared Function FilterButtonRect(ByVal header As Rectangle) As Rectangle
            Dim sz As Integer = Math.Min(16, header.Height - 2)
            Return New Rectangle(header.Right - sz - 2, header.Top + (header.Height - sz) \ 2, sz, sz)
        End Function

        Private _scaledFonts As New Dictionary(Of Tuple(Of Font, Single), Font)

        Private Function ScaledFont(ByVal f As Font) As Font
            If Zoom = 1.0F Then Return f
            Dim key As Tuple(Of Font, Single) = Tuple.Create(f, Zoom)
            Dim sf As Font = Nothing
            If Not _scaledFonts.TryGetValue(key, sf) Then
                sf = New Font(f.FontFamily, f.Size * Zoom, f.Style, f.Unit)
                _scaledFonts(key) = sf
            End If
            Return sf
        End Function

#End Region

#Region " Mouse "

        Private _dragging As Boolean

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If Not Focused AndAlso Not ContainsFocus Then Focus()
            Dim s As SheetView = ActiveSheet
            Dim area As AreaKind, row, col As Integer
            If s Is Nothing OrElse Not HitTest(e.Location, area, row, col) Then Return
            StopEditing(True)
            Select Case area
                Case AreaKind.ColumnHeader
                    If e.Button = MouseButtons.Left AndAlso row = s.ColumnHeader.RowCount - 1 Then
                        Dim c As Column = s.ColumnList.Items(col)
                        Dim v As Rectangle = ViewRect()
                        Dim slot As Slot = ColumnSlots(s, v.Left + RowHeaderWidth(s), v.Right).First(Function(x) x.Index = col)
                        If c._allowAutoFilter AndAlso e.X >= slot.Pos + slot.Size - 18 Then
                            ShowFilterMenu(s, col, New Point(e.X, e.Y))
                        ElseIf c._allowAutoSort Then
                            s.AutoSortColumn(col)
                        ElseIf (SelectionBlockOptions And SelectionBlockOptions.Columns) <> 0 AndAlso s.OperationMode = OperationMode.Normal Then
                            s.Selections.Clear()
                            s.AddSelection(-1, col, -1, 1)
                        End If
                    End If
                    RaiseEvent CellClick(Me, New CellClickEventArgs(s, row, col, e.X, e.Y, e.Button, True, False))
                Case AreaKind.RowHeader
                    MoveActive(s, row, s.ActiveColumnIndex, True)
                    If (SelectionBlockOptions And SelectionBlockOptions.Rows) <> 0 AndAlso s.OperationMode <> OperationMode.ReadOnly Then
                        s.Selections.Clear()
                        s.AddSelection(row, -1, 1, -1)
                    End If
                    RaiseEvent CellClick(Me, New CellClickEventArgs(s, row, col, e.X, e.Y, e.Button, False, True))
                Case Else
                    Dim anchorRow As Integer = s.ActiveRowIndex, anchorCol As Integer = s.ActiveColumnIndex
                    If Not MoveActive(s, row, col, True) Then Return
                    If e.Button = MouseButtons.Left Then
                        If (ModifierKeys And Keys.Shift) <> 0 AndAlso AllowsBlocks(s) Then
                            SelectBlock(s, anchorRow, anchorCol, row, col)
                        ElseIf (ModifierKeys And Keys.Control) <> 0 AndAlso AllowsBlocks(s) Then
                            s.Selections.Add(If(RowsSelect(s), New CellRange(row, -1, 1, -1), New CellRange(row, col, 1, 1)))
                        End If
                        _dragging = AllowsBlocks(s)
                        _dragAnchor = New Point(col, If((ModifierKeys And Keys.Shift) <> 0, anchorRow, row))
                    End If
                    RaiseEvent CellClick(Me, New CellClickEventArgs(s, row, col, e.X, e.Y, e.Button, False, False))
                    If e.Button = MouseButtons.Left Then ClickCellType(s, row, col)
            End Select
            Invalidate()
        End Sub
        Private _dragAnchor As Point

        Private Shared Function AllowsBlocks(ByVal s As SheetView) As Boolean
            Return s.SelectionPolicy <> SelectionPolicy.Single AndAlso s.OperationMode <> OperationMode.ReadOnly AndAlso
                   s.OperationMode <> OperationMode.SingleSelect AndAlso s.OperationMode <> OperationMode.RowMode
        End Function

        Private Sub SelectBlock(ByVal s As SheetView, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
            s.Selections.Clear()
            Dim top As Integer = Math.Min(r1, r2), rows As Integer = Math.Abs(r2 - r1) + 1
            If RowsSelect(s) Then
                s.Selections.Add(New CellRange(top, -1, rows, -1))
            Else
                s.Selections.Add(New CellRange(top, Math.Min(c1, c2), rows, Math.Abs(c2 - c1) + 1))
            End If
            s.Changed()
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim s As SheetView = ActiveSheet
            If Not _dragging OrElse s Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            Dim area As AreaKind, row, col As Integer
            If HitTest(e.Location, area, row, col) AndAlso area = AreaKind.Data AndAlso
               (row <> _dragAnchor.Y OrElse col <> _dragAnchor.X OrElse s.SelectionCount > 0) Then
                SelectBlock(s, _dragAnchor.Y, _dragAnchor.X, row, col)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _dragging = False
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim s As SheetView = ActiveSheet
            Dim area As AreaKind, row, col As Integer
            If s Is Nothing OrElse Not HitTest(e.Location, area, row, col) Then Return
            RaiseEvent CellDoubleClick(Me, New CellClickEventArgs(s, row, col, e.X, e.Y, e.Button, area = AreaKind.ColumnHeader, area = AreaKind.RowHeader))
            If area = AreaKind.Data AndAlso e.Button = MouseButtons.Left Then StartEditing(Nothing)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            Dim s As SheetView = ActiveSheet
            If s Is Nothing Then Return
            StopEditing(True)
            s.TopRow = Math.Max(s.FrozenRowCount, Math.Min(s.RowCount - 1, s.TopRow - Math.Sign(e.Delta) * 3))
            Invalidate()
        End Sub

        ''' <summary>A click on a check box cell toggles it; one on a button cell presses it.</summary>
        Private Sub ClickCellType(ByVal s As SheetView, ByVal row As Integer, ByVal col As Integer)
            Dim ct As BaseCellType = s.DataArea.GetCellType(row, col)
            If ct Is Nothing OrElse Not CanEdit(s, row, col) Then Return
            If ct.Kind = EditKind.CheckBox Then
                s.DataArea.SetValue(row, col, Not CheckBoxCellType.IsChecked(s.DataArea.GetValue(row, col)))
                RaiseEvent ButtonClicked(Me, New EditorNotifyEventArgs(s, Nothing, row, col))
            ElseIf ct.Kind = EditKind.Button Then
                RaiseEvent ButtonClicked(Me, New EditorNotifyEventArgs(s, Nothing, row, col))
            End If
        End Sub

        ''' <summary>Moves the active cell as the user asked: LeaveCell (which may cancel), then EnterCell.</summary>
        Private Function MoveActive(ByVal s As SheetView, ByVal row As Integer, ByVal col As Integer, ByVal select1 As Boolean) As Boolean
            row = Math.Max(0, Math.Min(row, s.RowCount - 1))
            col = Math.Max(0, Math.Min(col, s.ColumnCount - 1))
            If row <> s.ActiveRowIndex OrElse col <> s.ActiveColumnIndex Then
                StopEditing(True)
                Dim le As New LeaveCellEventArgs(s, s.ActiveRowIndex, s.ActiveColumnIndex, row, col)
                RaiseEvent LeaveCell(Me, le)
                If le.Cancel Then Return False
                s.SetActiveCell(row, col)
                RaiseEvent EnterCell(Me, New EnterCellEventArgs(s, row, col))
            End If
            If select1 AndAlso (s.SelectionCount = 0 OrElse (ModifierKeys And (Keys.Shift Or Keys.Control)) = 0) Then
                s.Selections.Clear()
                If RowsSelect(s) Then
                    s.Selections.Add(New CellRange(row, -1, 1, -1))
                ElseIf s.OperationMode = OperationMode.Normal Then
                    s.Selections.Add(New CellRange(row, col, 1, 1))
                End If
            End If
            ShowRow(_activeSheetIndex, row, VerticalPosition.Nearest)
            ShowColumn(_activeSheetIndex, col, HorizontalPosition.Nearest)
            Invalidate()
            Return True
        End Function

        ''' <summary>The list of a column's values shown under its filter button; a pick hides the other rows.</summary>
        Private Sub ShowFilterMenu(ByVal s As SheetView, ByVal col As Integer, ByVal at As Point)
            Dim menu As New ContextMenuStrip
            Dim column As Column = s.ColumnList.Items(col)
            Dim texts As New SortedSet(Of String)(StringComparer.CurrentCultureIgnoreCase)
            For r As Integer = 0 To s.RowCount - 1
                texts.Add(s.DataArea.GetText(r, col))
            Next
            Dim pick As Action(Of String) = Sub(t)
                                                s.RowFilter.Filter(column, t)
                                                RaiseEvent AutoFilteredColumn(Me, New AutoFilteredColumnEventArgs(col, t))
                                            End Sub
            menu.Items.Add("(All)", Nothing, Sub() pick(Nothing))
            For Each t As String In texts
                Dim text As String = t
                menu.Items.Add(If(text = "", "(Blanks)", text), Nothing, Sub() pick(text))
            Next
            menu.Show(Me, at)
        End Sub

#End Region

#Region " Keys "

        Private Function Lookup(ByVal keyData As Keys) As Object
            Dim k As New Keystroke(keyData And Keys.KeyCode, keyData And Keys.Modifiers)
            If _editor IsNot Nothing Then
                ' While editing, the editor's keys apply, less those the window turned off.
                If _ancestorMap.Get(k) Is SpreadActions.None Then Return SpreadActions.None
                Return _editingMap.Get(k)
            End If
            Dim r As Object = _focusedMap.Get(k)
            If r Is Nothing Then r = _ancestorMap.Get(k)
            Return r
        End Function

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Dim a As Object = Lookup(keyData)
            If a IsNot Nothing AndAlso a IsNot SpreadActions.None Then Return True
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim a As Object = Lookup(e.KeyData)
            If a IsNot Nothing AndAlso a IsNot SpreadActions.None Then
                e.Handled = PerformAction(a)
            ElseIf e.KeyCode = Keys.Space AndAlso ActiveSheet IsNot Nothing Then
                ClickCellType(ActiveSheet, ActiveSheet.ActiveRowIndex, ActiveSheet.ActiveColumnIndex)
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = " "c AndAlso IsToggleCell() Then Return
            Dim s As SheetView = ActiveSheet
            If s Is Nothing Then Return
            If TypeOf s.DataArea.GetCellType(s.ActiveRowIndex, s.ActiveColumnIndex) Is NumberCellType Then
                NumberEditor_KeyPress(Me, e)
                If e.Handled Then Return
            End If
            If StartEditing(e.KeyChar.ToString) Then e.Handled = True
        End Sub

        Private Function IsToggleCell() As Boolean
            Dim s As SheetView = ActiveSheet
            If s Is Nothing Then Return False
            Dim ct As BaseCellType = s.DataArea.GetCellType(s.ActiveRowIndex, s.ActiveColumnIndex)
            Return ct IsNot Nothing AndAlso ct.Kind <> EditKind.TextBox
        End Function

        Private Function PerformAction(ByVal action As Object) As Boolean
            Dim s As SheetView = ActiveSheet
            If s Is Nothing Then Return False
            Dim r As Integer = s.ActiveRowIndex, c As Integer = s.ActiveColumnIndex
            Dim page As Integer = Math.Max(1, RowSlots(s, 0, ViewRect.Height - ColumnHeaderHeight(s)).Count - 1)
            Select Case CStr(action)
                Case "StopEditing" : StopEditing(True) : Return True
                Case "CancelEditing" : StopEditing(False) : Return True
                Case "MoveToNextRow" : r = NextShown(s, r, 1)
                Case "MoveToPreviousRow" : r = NextShown(s, r, -1)
                Case "MoveToNextPageOfRows" : r = NextShown(s, r, page)
                Case "MoveToPreviousPageOfRows" : r = NextShown(s, r, -page)
                Case "MoveToNextColumn" : c = NextColumn(s, c, 1)
                Case "MoveToPreviousColumn" : c = NextColumn(s, c, -1)
                Case "MoveToFirstColumn" : c = NextColumn(s, -1, 1)
                Case "MoveToLastColumn" : c = NextColumn(s, s.ColumnCount, -1)
                Case "MoveToFirstCell" : r = NextShown(s, -1, 1) : c = NextColumn(s, -1, 1)
                Case "MoveToLastCell" : r = NextShown(s, s.RowCount, -1) : c = NextColumn(s, s.ColumnCount, -1)
                Case "MoveToNextColumnWrap"
                    Dim n As Integer = NextColumn(s, c, 1)
                    If n = c Then r = NextShown(s, r, 1) : n = NextColumn(s, -1, 1)
                    c = n
                Case "MoveToPreviousColumnWrap"
                    Dim n As Integer = NextColumn(s, c, -1)
                    If n = c Then r = NextShown(s, r, -1) : n = NextColumn(s, s.ColumnCount, -1)
                    c = n
                Case Else : Return False
            End Select
            If s.RowCount = 0 OrElse s.ColumnCount = 0 Then Return True
            StopEditing(True)
            MoveActive(s, r, c, True)
            Return True
        End Function

        Private Shared Function NextShown(ByVal s As SheetView, ByVal row As Integer, ByVal delta As Integer) As Integer
            Dim rows As List(Of Row) = s.RowList.Items
            Dim target As Integer = row, steps As Integer = Math.Abs(delta), i As Integer = row
            Do While steps > 0
                i += Math.Sign(delta)
                If i < 0 OrElse i >= rows.Count Then Exit Do
                If Shown(rows(i)) Then target = i : steps -= 1
            Loop
            Return target
        End Function

        Private Shared Function NextColumn(ByVal s As SheetView, ByVal col As Integer, ByVal delta As Integer) As Integer
            Dim cols As List(Of Column) = s.ColumnList.Items
            Dim i As Integer = col + delta
            While i >= 0 AndAlso i < cols.Count
                If cols(i)._visible Then Return i
                i += delta
            End While
            Return Math.Max(0, Math.Min(col, cols.Count - 1))
        End Function

#End Region

#Region " Editing "

        Private _editor As Control
        Private _editRow, _editCol As Integer
        Private _editSheet As SheetView

        Private Shared Function CanEdit(ByVal s As SheetView, ByVal row As Integer, ByVal col As Integer) As Boolean
            If Not s.DataArea.Contains(row, col) Then Return False
            Select Case s.OperationMode
                Case OperationMode.ReadOnly, OperationMode.SingleSelect
                    Return False
            End Select
            Return Not (s.Protect AndAlso s.DataArea.GetStyle(row, col).Locked)
        End Function

        ''' <summary>Shows the active cell's editor, starting from text (the key typed) or the cell's own text.</summary>
        Friend Function StartEditing(ByVal text As String) As Boolean
            Dim s As SheetView = ActiveSheet
            If s Is Nothing OrElse _editor IsNot Nothing Then Return False
            Dim row As Integer = s.ActiveRowIndex, col As Integer = s.ActiveColumnIndex
            If Not CanEdit(s, row, col) Then Return False
            Dim ct As BaseCellType = s.DataArea.GetCellType(row, col)
            Dim kind As EditKind = If(ct Is Nothing, EditKind.TextBox, ct.Kind)
            If kind = EditKind.CheckBox OrElse kind = EditKind.Button Then Return False
            ShowRow(_activeSheetIndex, row, VerticalPosition.Nearest)
            ShowColumn(_activeSheetIndex, col, HorizontalPosition.Nearest)
            Dim rect As Rectangle = CellRect(s, row, col)
            If rect.IsEmpty Then Return False
            Dim st As StyleInfo = s.DataArea.GetStyle(row, col)
            Dim current As String = s.DataArea.GetText(row, col)
            If kind = EditKind.ComboBox Then
                Dim combo As ComboBoxCellType = DirectCast(ct, ComboBoxCellType)
                Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown}
                cb.Items.AddRange(combo.Items)
                If combo.MaxLength > 0 Then cb.MaxLength = combo.MaxLength
                cb.Text = If(text, current)
                AddHandler cb.SelectedIndexChanged, AddressOf Editor_TextChanged
                _editor = cb
            Else
                Dim tb As New TextBox With {.BorderStyle = BorderStyle.None, .Text = If(text, current), .Multiline = False}
                Dim tct As TextCellType = TryCast(ct, TextCellType)
                If tct IsNot Nothing Then tb.CharacterCasing = tct.CharacterCasing : tb.MaxLength = tct.MaxLength
                tb.TextAlign = If(st.HorizontalAlignment = CellHorizontalAlignment.Right OrElse (ct IsNot Nothing AndAlso ct.DefaultAlignment = CellHorizontalAlignment.Right AndAlso st.HorizontalAlignment = CellHorizontalAlignment.General),
                                  Windows.Forms.HorizontalAlignment.Right, Windows.Forms.HorizontalAlignment.Left)
                AddHandler tb.TextChanged, AddressOf Editor_TextChanged
                If TypeOf ct Is NumberCellType Then AddHandler tb.KeyPress, AddressOf NumberEditor_KeyPress
                _editor = tb
            End If
            _editSheet = s : _editRow = row : _editCol = col
            _editor.Font = ScaledFont(CellFont(st))
            _editor.BackColor = If(st.BackColor.IsEmpty, SystemColors.Window, st.BackColor)
            _editor.ForeColor = If(st.ForeColor.IsEmpty, SystemColors.WindowText, st.ForeColor)
            _editor.Bounds = Rectangle.Inflate(rect, -1, -1)
            If _editor.Height < rect.Height - 2 Then _editor.Top = rect.Top + (rect.Height - _editor.Height) \ 2
            AddHandler _editor.KeyDown, AddressOf Editor_KeyDown
            AddHandler _editor.KeyPress, AddressOf Editor_KeyPress
            AddHandler _editor.Leave, AddressOf Editor_Leave
            Controls.Add(_editor)
            _editor.Focus()
            Dim box As TextBox = TryCast(_editor, TextBox)
            If box IsNot Nothing Then
                If text Is Nothing AndAlso EditModeReplace Then box.SelectAll() Else box.SelectionStart = box.TextLength
            End If
            RaiseEvent EditModeOn(Me, EventArgs.Empty)
            Return True
        End Function

        ''' <summary>Closes the editor, keeping (commit) or dropping what was typed.</summary>
        Friend Sub StopEditing(ByVal commit As Boolean)
            Dim ed As Control = _editor
            If ed Is Nothing Then Return
            _editor = Nothing
            If commit Then
                Try
                    _editSheet.DataArea.SetText(_editRow, _editCol, ed.Text)
                Catch ex As ArgumentException
                    ' A bound column refused the text: the cell keeps its value.
                Catch ex As FormatException
                End Try
            End If
            RemoveHandler ed.Leave, AddressOf Editor_Leave
            Dim hadFocus As Boolean = ed.ContainsFocus
            Controls.Remove(ed)
            ed.Dispose()
            If hadFocus Then Focus()
            RaiseEvent EditModeOff(Me, EventArgs.Empty)
            Invalidate()
        End Sub

        Private Sub Editor_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _editor Is Nothing Then Return
            RaiseEvent EditChange(Me, New EditorNotifyEventArgs(_editSheet, _editor, _editRow, _editCol))
        End Sub

        Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            OnKeyDown(e)
            If e.Handled Then e.SuppressKeyPress = True
        End Sub

        Private Sub Editor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            If e.KeyChar = ChrW(13) OrElse e.KeyChar = ChrW(27) OrElse e.KeyChar = ChrW(9) Then e.Handled = True
        End Sub

        ''' <summary>A number cell's editor takes digits, a sign and separators only.</summary>
        Private Sub NumberEditor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            If Not (Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) OrElse "-.,".IndexOf(e.KeyChar) >= 0) Then e.Handled = True
        End Sub

        Private Sub Editor_Leave(ByVal sender As Object, ByVal e As EventArgs)
            StopEditing(True)
        End Sub

        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            ' Keys the editor's map binds (Enter, Escape, Tab) stay with the grid.
            If _editor IsNot Nothing Then
                Dim a As Object = Lookup(keyData)
                If a IsNot Nothing AndAlso a IsNot SpreadActions.None Then
                    Dim e As New KeyEventArgs(keyData)
                    OnKeyDown(e)
                    If e.Handled Then Return True
                End If
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

#End Region

#Region " Search "

        ''' <summary>
        ''' Looks for text in the cells rowStart..rowEnd by columnStart..columnEnd, row by row. An
        ''' exact match wants the whole text (or value); otherwise the cell's text starts with it
        ''' (startsWith) or contains it. Found cell in foundRow/foundColumn; -1 when none.
        ''' </summary>
        Public Sub Search(ByVal sheetIndex As Integer, ByVal searchString As String, ByVal matchCase As Boolean, ByVal exactMatch As Boolean,
                          ByVal useWildCards As Boolean, ByVal startsWith As Boolean, ByVal rowStart As Integer, ByVal columnStart As Integer,
                          ByVal rowEnd As Integer, ByVal columnEnd As Integer, ByRef foundRow As Integer, ByRef foundColumn As Integer)
            foundRow = -1 : foundColumn = -1
            If sheetIndex < 0 OrElse sheetIndex >= _sheets.Count OrElse searchString Is Nothing Then Return
            Dim s As SheetView = _sheets(sheetIndex)
            rowEnd = Math.Min(rowEnd, s.RowCount - 1)
            columnEnd = Math.Min(columnEnd, s.ColumnCount - 1)
            For r As Integer = Math.Max(0, rowStart) To rowEnd
                For c As Integer = Math.Max(0, columnStart) To columnEnd
                    If Matches(s, r, c, searchString, matchCase, exactMatch, useWildCards, startsWith) Then
                        foundRow = r : foundColumn = c
                        Return
                    End If
                Next
            Next
        End Sub

        Private Shared Function Matches(ByVal s As SheetView, ByVal r As Integer, ByVal c As Integer, ByVal find As String, ByVal matchCase As Boolean,
                                        ByVal exact As Boolean, ByVal wild As Boolean, ByVal startsWith As Boolean) As Boolean
            Dim cmp As StringComparison = If(matchCase, StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase)
            Dim v As Object = s.DataArea.GetValue(r, c)
            For Each text As String In {s.DataArea.GetText(r, c), If(v Is Nothing, "", CStr(v))}
                If wild Then
                    If If(matchCase, text, text.ToUpper) Like If(matchCase, find, find.ToUpper) Then Return True
                ElseIf exact Then
                    If String.Equals(text, find, cmp) Then Return True
                ElseIf startsWith Then
                    If text.StartsWith(find, cmp) Then Return True
                ElseIf text.IndexOf(find, cmp) >= 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Sub SearchWithDialog(ByVal sheetIndex As Integer)
            SearchWithDialog(sheetIndex, "", False, False, False, False, 0, 0)
        End Sub

        ''' <summary>Asks for a text, then finds it from the cell after (row, column), wrapping round.</summary>
        Public Sub SearchWithDialog(ByVal sheetIndex As Integer, ByVal searchString As String, ByVal matchCase As Boolean, ByVal exactMatch As Boolean,
                                    ByVal useWildCards As Boolean, ByVal startsWith As Boolean, ByVal row As Integer, ByVal column As Integer)
            If sheetIndex < 0 OrElse sheetIndex >= _sheets.Count Then Return
            Dim find As String = Interaction.InputBox("Find what:", "Search", searchString)
            If find = "" Then Return
            Dim s As SheetView = _sheets(sheetIndex)
            Dim fr, fc As Integer
            Dim startRow As Integer = Math.Max(row, s.ActiveRowIndex)
            Search(sheetIndex, find, matchCase, exactMatch, useWildCards, startsWith, startRow + 1, 0, s.RowCount - 1, s.ColumnCount - 1, fr, fc)
            If fr < 0 Then Search(sheetIndex, find, matchCase, exactMatch, useWildCards, startsWith, 0, 0, startRow, s.ColumnCount - 1, fr, fc)
            If fr < 0 Then
                MessageBox.Show("""" & find & """ was not found.", "Search")
                Return
            End If
            ActiveSheetIndex = sheetIndex
            MoveActive(s, fr, fc, True)
            ShowActiveCell(VerticalPosition.Center, HorizontalPosition.Nearest)
        End Sub

#End Region

    End Class

End Namespace
