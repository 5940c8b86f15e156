' Stand-in for the FarPoint Spread appearance classes: StyleInfo and NamedStyle, the sheet and
' spread skins, the header, focus, selection and interface renderers, alternating rows and the
' text tip appearance. They keep what they are given; the grid draws with the colours, fonts,
' alignment, cell types and grid lines they hold.

Namespace FarPoint.Win

    ''' <summary>An image drawn in a cell, placed by its alignment.</summary>
    Public Class Picture
        Public ReadOnly Property Image As Image
        Public Property AlignHorz As HorizontalAlignment
        Public Property AlignVert As VerticalAlignment

        Public Sub New(ByVal image As Image)
            _Image = image
        End Sub

        Friend Sub Paint(ByVal g As Graphics, ByVal r As Rectangle)
            If Image Is Nothing Then Return
            Dim w As Integer = Math.Min(Image.Width, r.Width), h As Integer = Math.Min(Image.Height, r.Height)
            Dim x As Integer = If(AlignHorz = HorizontalAlignment.Left, r.Left, If(AlignHorz = HorizontalAlignment.Right, r.Right - w, r.Left + (r.Width - w) \ 2))
            Dim y As Integer = If(AlignVert = VerticalAlignment.Top, r.Top, If(AlignVert = VerticalAlignment.Bottom, r.Bottom - h, r.Top + (r.Height - h) \ 2))
            g.DrawImage(Image, New Rectangle(x, y, w, h), New Rectangle(0, 0, w, h), GraphicsUnit.Pixel)
        End Sub
    End Class

End Namespace

Namespace FarPoint.Win.Spread

    ''' <summary>
    ''' Appearance a cell, row, column, header or sheet carries. A value that is not set falls
    ''' through to the next level (cell, row, column, alternating row, sheet, named parent).
    ''' </summary>
    Public Class StyleInfo
        Friend _backColor As Color?
        Friend _foreColor As Color?
        Friend _font As Font
        Friend _locked As Boolean?
        Friend _hAlign As CellHorizontalAlignment?
        Friend _vAlign As CellVerticalAlignment?
        Friend _cellType As ICellType
        Friend _renderer As Object
        Friend Changed As Action

        Public Property BackColor As Color
            Get
                Return _backColor.GetValueOrDefault(Color.Empty)
            End Get
            Set(ByVal value As Color)
                _backColor = value : Notify()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _foreColor.GetValueOrDefault(Color.Empty)
            End Get
            Set(ByVal value As Color)
                _foreColor = value : Notify()
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value : Notify()
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Return _locked.GetValueOrDefault(False)
            End Get
            Set(ByVal value As Boolean)
                _locked = value : Notify()
            End Set
        End Property

        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return _hAlign.GetValueOrDefault(CellHorizontalAlignment.General)
            End Get
            Set(ByVal value As CellHorizontalAlignment)
                _hAlign = value : Notify()
            End Set
        End Property

        Public Property VerticalAlignment As CellVerticalAlignment
            Get
                Return _vAlign.GetValueOrDefault(CellVerticalAlignment.General)
            End Get
            Set(ByVal value As CellVerticalAlignment)
                _vAlign = value : Notify()
            End Set
        End Property

        Public Property CellType As ICellType
            Get
                Return _cellType
            End Get
            Set(ByVal value As ICellType)
                _cellType = value : Notify()
            End Set
        End Property

        Public Property Renderer As Object
            Get
                Return _renderer
            End Get
            Set(ByVal value As Object)
                _renderer = value : Notify()
            End Set
        End Property

        ''' <summary>Name of the NamedStyle this style falls back to.</summary>
        Public Property Parent As String
        Public Property NoteIndicatorColor As Color = Color.Red
        Public Property VisualStyles As VisualStyles = VisualStyles.Auto

        Friend Sub ResetBackColor()
            _backColor = Nothing : Notify()
        End Sub

        Friend Sub ResetForeColor()
            _foreColor = Nothing : Notify()
        End Sub

        Friend Sub Clear()
            _backColor = Nothing : _foreColor = Nothing : _font = Nothing : _locked = Nothing
            _hAlign = Nothing : _vAlign = Nothing : _cellType = Nothing : _renderer = Nothing : Parent = Nothing
        End Sub

        Private Sub Notify()
            If Changed IsNot Nothing Then Changed()
        End Sub

        ''' <summary>Fills what this style leaves unset from the given one.</summary>
        Friend Sub FillFrom(ByVal other As StyleInfo)
            If other Is Nothing Then Return
            If Not _backColor.HasValue AndAlso other._backColor.HasValue AndAlso Not other._backColor.Value.IsEmpty Then _backColor = other._backColor
            If Not _foreColor.HasValue AndAlso other._foreColor.HasValue AndAlso Not other._foreColor.Value.IsEmpty Then _foreColor = other._foreColor
            If _font Is Nothing Then _font = other._font
            If Not _locked.HasValue Then _locked = other._locked
            If Not _hAlign.HasValue OrElse _hAlign.Value = CellHorizontalAlignment.General Then
                If other._hAlign.HasValue Then _hAlign = other._hAlign
            End If
            If Not _vAlign.HasValue OrElse _vAlign.Value = CellVerticalAlignment.General Then
                If other._vAlign.HasValue Then _vAlign = other._vAlign
            End If
            If _cellType Is Nothing Then _cellType = other._cellType
            If _renderer Is Nothing Then _renderer = other._renderer
            If Parent Is Nothing Then Parent = other.Parent
        End Sub
    End Class

    ''' <summary>A style kept under a name in the grid's NamedStyles.</summary>
    Public Class NamedStyle
        Inherits StyleInfo

        Public Property Name As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class NamedStyleCollection
        Inherits System.Collections.ObjectModel.Collection(Of NamedStyle)

        Public Sub AddRange(ByVal styles As NamedStyle())
            For Each s As NamedStyle In styles
                Add(s)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As NamedStyle
            Get
                For Each s As NamedStyle In Me
                    If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
                Next
                Return Nothing
            End Get
        End Property
    End Class

    ''' <summary>Fore and back colours of the odd (index 0) and even (index 1) data rows.</summary>
    Public Class AlternatingRow
        Inherits StyleInfo
    End Class

    Public Class AlternatingRows
        Private ReadOnly _rows As New List(Of AlternatingRow)
        Private ReadOnly _changed As Action

        Friend Sub New(ByVal changed As Action)
            _changed = changed
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As AlternatingRow
            Get
                Return [Get](index)
            End Get
        End Property

        Public Function [Get](ByVal index As Integer) As AlternatingRow
            While _rows.Count <= index
                Dim r As New AlternatingRow
                r.Changed = _changed
                _rows.Add(r)
            End While
            Return _rows(index)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Math.Max(_rows.Count, 1)
            End Get
        End Property

        ''' <summary>The alternating style of a data row, or Nothing when none is set.</summary>
        Friend Function ForRow(ByVal row As Integer) As StyleInfo
            If _rows.Count < 2 Then Return If(_rows.Count = 1, _rows(0), Nothing)
            Return _rows(row Mod _rows.Count)
        End Function
    End Class

    ''' <summary>
    ''' A sheet's colour scheme: gray area, cells, grid lines, headers, selection and the two
    ''' alternating row colours. Apply copies them onto a sheet (or every sheet of a grid).
    ''' </summary>
    Public Class SheetSkin
        Friend ReadOnly Property Name As String
        Friend ReadOnly Property BackColor As Color
        Friend ReadOnly Property CellBackColor As Color
        Friend ReadOnly Property CellForeColor As Color
        Friend ReadOnly Property GridLineColor As Color
        Friend ReadOnly Property GridLines As GridLines
        Friend ReadOnly Property HeaderBackColor As Color
        Friend ReadOnly Property HeaderForeColor As Color
        Friend ReadOnly Property LockedBackColor As Color
        Friend ReadOnly Property LockedForeColor As Color
        Friend ReadOnly Property SelectionBackColor As Color
        Friend ReadOnly Property SelectionForeColor As Color
        Friend ReadOnly Property OddRowBackColor As Color
        Friend ReadOnly Property EvenRowBackColor As Color
        Friend ReadOnly Property Flags As Boolean()
        Friend ReadOnly Property StyleNames As String()

        Public Sub New(ByVal name As String, ByVal backColor As Color, ByVal cellBackColor As Color, ByVal cellForeColor As Color,
                       ByVal gridLineColor As Color, ByVal gridLines As GridLines, ByVal headerBackColor As Color, ByVal headerForeColor As Color,
                       ByVal selectionBackColor As Color, ByVal selectionForeColor As Color, ByVal oddRowBackColor As Color, ByVal evenRowBackColor As Color,
                       ByVal flag1 As Boolean, ByVal flag2 As Boolean, ByVal flag3 As Boolean, ByVal flag4 As Boolean, ByVal flag5 As Boolean)
            Me.New(name, backColor, cellBackColor, cellForeColor, gridLineColor, gridLines, headerBackColor, headerForeColor,
                   Color.Empty, Color.Empty, selectionBackColor, selectionForeColor, oddRowBackColor, evenRowBackColor,
                   flag1, flag2, flag3, flag4, flag5, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Sub

        Public Sub New(ByVal name As String, ByVal backColor As Color, ByVal cellBackColor As Color, ByVal cellForeColor As Color,
                       ByVal gridLineColor As Color, ByVal gridLines As GridLines, ByVal headerBackColor As Color, ByVal headerForeColor As Color,
                       ByVal lockedBackColor As Color, ByVal lockedForeColor As Color,
                       ByVal selectionBackColor As Color, ByVal selectionForeColor As Color, ByVal oddRowBackColor As Color, ByVal evenRowBackColor As Color,
                       ByVal flag1 As Boolean, ByVal flag2 As Boolean, ByVal flag3 As Boolean, ByVal flag4 As Boolean,
                       ByVal flag5 As Boolean, ByVal flag6 As Boolean, ByVal flag7 As Boolean, ByVal flag8 As Boolean,
                       ByVal columnHeaderStyle As String, ByVal columnFooterStyle As String, ByVal rowHeaderStyle As String,
                       ByVal dataAreaStyle As String, ByVal cornerStyle As String)
            _Name = name
            _BackColor = backColor
            _CellBackColor = cellBackColor
            _CellForeColor = cellForeColor
            _GridLineColor = gridLineColor
            _GridLines = gridLines
            _HeaderBackColor = headerBackColor
            _HeaderForeColor = headerForeColor
            _LockedBackColor = lockedBackColor
            _LockedForeColor = lockedForeColor
            _SelectionBackColor = selectionBackColor
            _SelectionForeColor = selectionForeColor
            _OddRowBackColor = oddRowBackColor
            _EvenRowBackColor = evenRowBackColor
            _Flags = {flag1, flag2, flag3, flag4, flag5, flag6, flag7, flag8}
            _StyleNames = {columnHeaderStyle, columnFooterStyle, rowHeaderStyle, dataAreaStyle, cornerStyle}
        End Sub

        Public Sub Apply(ByVal spread As FpSpread)
            For Each s As SheetView In spread.Sheets
                Apply(s)
            Next
        End Sub

        Public Sub Apply(ByVal sheet As SheetView)
            sheet.BeginUpdate()
            If Not BackColor.IsEmpty Then sheet.GrayAreaBackColor = BackColor
            If Not CellBackColor.IsEmpty Then sheet.DefaultStyle.BackColor = CellBackColor
            If Not CellForeColor.IsEmpty Then sheet.DefaultStyle.ForeColor = CellForeColor
            Dim line As New GridLine(GridLineType.Flat, If(GridLineColor.IsEmpty, Color.LightGray, GridLineColor))
            Dim none As New GridLine(GridLineType.None, Color.Empty)
            sheet.HorizontalGridLine = If((GridLines And GridLines.Horizontal) <> 0, line, none)
            sheet.VerticalGridLine = If((GridLines And GridLines.Vertical) <> 0, line, none)
            If Not HeaderBackColor.IsEmpty Then
                sheet.ColumnHeader.DefaultStyle.BackColor = HeaderBackColor
                sheet.RowHeader.DefaultStyle.BackColor = HeaderBackColor
                sheet.SheetCornerStyle.BackColor = HeaderBackColor
            End If
            If Not HeaderForeColor.IsEmpty Then
                sheet.ColumnHeader.DefaultStyle.ForeColor = HeaderForeColor
                sheet.RowHeader.DefaultStyle.ForeColor = HeaderForeColor
            End If
            If Not SelectionBackColor.IsEmpty Then sheet.SelectionBackColor = SelectionBackColor
            If Not SelectionForeColor.IsEmpty Then sheet.SelectionForeColor = SelectionForeColor
            If Not OddRowBackColor.IsEmpty Then sheet.AlternatingRows(0).BackColor = OddRowBackColor
            If Not EvenRowBackColor.IsEmpty Then sheet.AlternatingRows(1).BackColor = EvenRowBackColor
            If StyleNames(3) IsNot Nothing Then sheet.DefaultStyle.Parent = StyleNames(3)
            If StyleNames(0) IsNot Nothing Then sheet.ColumnHeader.DefaultStyle.Parent = StyleNames(0)
            If StyleNames(2) IsNot Nothing Then sheet.RowHeader.DefaultStyle.Parent = StyleNames(2)
            If StyleNames(4) IsNot Nothing Then sheet.SheetCornerStyle.Parent = StyleNames(4)
            sheet.EndUpdate()
        End Sub
    End Class

    ''' <summary>A grid-wide skin: the default named styles and renderers of every area.</summary>
    Public Class SpreadSkin
        Public Property Name As String
        Public Property DefaultStyle As NamedStyle
        Public Property ColumnHeaderDefaultStyle As NamedStyle
        Public Property ColumnFooterDefaultStyle As NamedStyle
        Public Property RowHeaderDefaultStyle As NamedStyle
        Public Property CornerDefaultStyle As NamedStyle
        Public Property FocusRenderer As Object
        Public Property InterfaceRenderer As Object
        Public Property ScrollBarRenderer As Object
        Public Property SelectionRenderer As ISelectionRenderer

        ''' <summary>
        ''' Only the focus and selection renderers are passed to the grid in this stub;
        ''' InterfaceRenderer and ScrollBarRenderer are kept but not applied. Spread's
        ''' SpreadSkin.Apply sets those on the control as well.
        ''' </summary>
        Public Sub Apply(ByVal spread As FpSpread)
            For Each ns As NamedStyle In {DefaultStyle, ColumnHeaderDefaultStyle, ColumnFooterDefaultStyle, RowHeaderDefaultStyle, CornerDefaultStyle}
                If ns IsNot Nothing AndAlso ns.Name IsNot Nothing AndAlso spread.NamedStyles(ns.Name) Is Nothing Then spread.NamedStyles.Add(ns)
            Next
            If FocusRenderer IsNot Nothing Then spread.FocusRenderer = FocusRenderer
            If SelectionRenderer IsNot Nothing Then spread.SelectionRenderer = SelectionRenderer
            For Each s As SheetView In spread.Sheets
                If DefaultStyle IsNot Nothing Then s.DefaultStyle.Parent = DefaultStyle.Name
                If ColumnHeaderDefaultStyle IsNot Nothing Then s.ColumnHeader.DefaultStyle.Parent = ColumnHeaderDefaultStyle.Name
                If RowHeaderDefaultStyle IsNot Nothing Then s.RowHeader.DefaultStyle.Parent = RowHeaderDefaultStyle.Name
                If CornerDefaultStyle IsNot Nothing Then s.SheetCornerStyle.Parent = CornerDefaultStyle.Name
            Next
            spread.Invalidate()
        End Sub
    End Class

    ''' <summary>A grid line: its kind and colour.</summary>
    Public Class GridLine
        Public ReadOnly Property Type As GridLineType
        Public ReadOnly Property Color As Color

        Public Sub New(ByVal type As GridLineType)
            Me.New(type, Color.LightGray)
        End Sub

        Public Sub New(ByVal type As GridLineType, ByVal color As Color)
            _Type = type
            _Color = color
        End Sub

        Friend ReadOnly Property Visible As Boolean
            Get
                Return Type <> GridLineType.None AndAlso Color <> Color.Transparent AndAlso Not Color.IsEmpty
            End Get
        End Property

        Friend ReadOnly Property Width As Integer
            Get
                Select Case Type
                    Case GridLineType.ThickFlat, GridLineType.ThickLight, GridLineType.ThickSolid, GridLineType.BorderMax
                        Return 2
                    Case Else
                        Return 1
                End Select
            End Get
        End Property
    End Class

    ''' <summary>Colours and font of the tip shown for a cell's note or clipped text.</summary>
    Public Class TipAppearance
        Public Property BackColor As Color = SystemColors.Info
        Public Property ForeColor As Color = SystemColors.InfoText
        Public Property Font As Font
    End Class

    ''' <summary>Paints the selected block of cells over their contents.</summary>
    Public Interface ISelectionRenderer
        Sub PaintSelection(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
    End Interface

    ''' <summary>Fills the selected block with a translucent highlight.</summary>
    Public Class DefaultSelectionRenderer
        Implements ISelectionRenderer

        Public Sub PaintSelection(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) Implements ISelectionRenderer.PaintSelection
            Using b As New SolidBrush(Color.FromArgb(60, SystemColors.Highlight))
                g.FillRectangle(b, x, y, width, height)
            End Using
        End Sub
    End Class

    ''' <summary>Draws the frame around the active cell, with the given pen thickness.</summary>
    Public Class DefaultFocusIndicatorRenderer
        Friend ReadOnly Property Thickness As Integer

        Public Sub New()
            Me.New(1)
        End Sub

        Public Sub New(ByVal thickness As Integer)
            _Thickness = Math.Max(1, thickness)
        End Sub

        Friend Overridable Sub Paint(ByVal g As Graphics, ByVal r As Rectangle)
            Using p As New Pen(Color.Black, Thickness)
                p.DashStyle = Drawing2D.DashStyle.Dot
                g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1)
            End Using
        End Sub
    End Class

    Public Class EnhancedFocusIndicatorRenderer
        Inherits DefaultFocusIndicatorRenderer

        Public Sub New()
            MyBase.New(1)
        End Sub

        Public Sub New(ByVal thickness As Integer)
            MyBase.New(thickness)
        End Sub

        Friend Overrides Sub Paint(ByVal g As Graphics, ByVal r As Rectangle)
            Using p As New Pen(Color.FromArgb(51, 94, 168), Thickness)
                g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1)
            End Using
        End Sub
    End Class

    ''' <summary>Colours of the parts around the cells (gray area, tab strip, scroll box).</summary>
    Public Class EnhancedInterfaceRenderer
        Public Property GrayAreaColor As Color
        Public Property ScrollBoxBackgroundColor As Color
        Public Property SheetTabLowerActiveColor As Color
        Public Property SheetTabLowerNormalColor As Color
        Public Property SheetTabUpperActiveColor As Color
        Public Property SheetTabUpperNormalColor As Color
        Public Property TabStripBackgroundColor As Color
    End Class

    ''' <summary>
    ''' This stub holds nothing, so a skin that names it changes no drawing. Spread's
    ''' EnhancedScrollBarRenderer carries colours for the scroll bar parts and paints with them.
    ''' </summary>
    Public Class EnhancedScrollBarRenderer
    End Class

End Namespace

Namespace FarPoint.Win.Spread.CellType

    ''' <summary>
    ''' Header look: the back colour used for the header of the active row or column and the
    ''' colours of the header itself.
    ''' </summary>
    Public Class EnhancedColumnHeaderRenderer
        Public Property Name As String
        Public Property BackColor As Color
        Public Property ForeColor As Color
        Public Property Font As Font
        Public Property RightToLeft As RightToLeft
        Public Property SelectedActiveBackgroundColor As Color
        Public Property SelectedBackgroundColor As Color
        Public Property SelectedGridLineColor As Color
        Public Property TextRotationAngle As Double
    End Class

    Public Class EnhancedRowHeaderRenderer
        Inherits EnhancedColumnHeaderRenderer
    End Class

    Public Class EnhancedCornerRenderer
        Inherits EnhancedColumnHeaderRenderer
    End Class

End Namespace
