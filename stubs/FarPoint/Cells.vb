' Stand-in for the FarPoint Spread cells: Cell and the Cells collection of a sheet or header.
' A cell's value lives in its row (or, when the sheet is bound, in the bound DataRow); its text
' is that value formatted by the cell type in force, and text set on it is parsed back into a value.

Namespace FarPoint.Win.Spread

    ''' <summary>What one cell holds beyond what its row and column give it.</summary>
    Friend Class CellData
        Public Value As Object
        Public Style As StyleInfo
        ''' <summary>
        ''' Spans are stored for each cell. However, this stub's Cell class has no RowSpan or
        ''' ColumnSpan property to set them, unlike the Cell of FarPoint Spread, which exposes both.
        ''' </summary>
        Public RowSpan As Integer = 1
        Public ColumnSpan As Integer = 1
    End Class

    ''' <summary>Which part of a sheet a cell belongs to.</summary>
    Friend Enum AreaKind
        Data
        ColumnHeader
        RowHeader
        ColumnFooter
    End Enum

    ''' <summary>The cells of one part of a sheet: its rows crossed with its columns.</summary>
    Friend Class CellArea
        Public ReadOnly Sheet As SheetView
        Public ReadOnly Kind As AreaKind
        Public ReadOnly RowList As Rows
        Public ReadOnly ColumnList As Columns
        Public ReadOnly DefaultStyle As StyleInfo

        Public Sub New(ByVal sheet As SheetView, ByVal kind As AreaKind, ByVal rows As Rows, ByVal columns As Columns, ByVal defaultStyle As StyleInfo)
            Me.Sheet = sheet : Me.Kind = kind : RowList = rows : ColumnList = columns : Me.DefaultStyle = defaultStyle
        End Sub

        Public Function Contains(ByVal r As Integer, ByVal c As Integer) As Boolean
            Return r >= 0 AndAlso c >= 0 AndAlso r < RowList.Count AndAlso c < ColumnList.Count
        End Function

        Public Function Data(ByVal r As Integer, ByVal c As Integer, ByVal create As Boolean) As CellData
            If Not Contains(r, c) Then Return Nothing
            Dim row As Row = RowList.Items(r)
            Dim col As Column = ColumnList.Items(c)
            Dim d As CellData = Nothing
            If Not row.Cells.TryGetValue(col, d) AndAlso create Then
                d = New CellData
                row.Cells(col) = d
            End If
            Return d
        End Function

        ''' <summary>The bound table column a data cell shows, or Nothing.</summary>
        Private Function BoundField(ByVal row As Row, ByVal col As Column) As DataColumn
            If Kind <> AreaKind.Data OrElse row.DataRow Is Nothing OrElse String.IsNullOrEmpty(col._dataField) Then Return Nothing
            Dim t As DataTable = row.DataRow.Table
            If t Is Nothing OrElse Not t.Columns.Contains(col._dataField) Then Return Nothing
            Return t.Columns(col._dataField)
        End Function

        Public Function GetValue(ByVal r As Integer, ByVal c As Integer) As Object
            If Not Contains(r, c) Then Return Nothing
            Dim row As Row = RowList.Items(r)
            Dim f As DataColumn = BoundField(row, ColumnList.Items(c))
            If f IsNot Nothing Then
                Dim dr As DataRow = row.DataRow
                If dr.RowState = DataRowState.Deleted OrElse dr.RowState = DataRowState.Detached Then Return Nothing
                Dim v As Object = dr(f)
                Return If(IsDBNull(v), Nothing, v)
            End If
            Dim d As CellData = Data(r, c, False)
            Return If(d Is Nothing, Nothing, d.Value)
        End Function

        Public Sub SetValue(ByVal r As Integer, ByVal c As Integer, ByVal value As Object)
            If Not Contains(r, c) Then Return
            Dim row As Row = RowList.Items(r)
            Dim f As DataColumn = BoundField(row, ColumnList.Items(c))
            If f IsNot Nothing Then
                If value Is Nothing OrElse (TypeOf value Is String AndAlso value = "" AndAlso f.DataType IsNot GetType(String)) Then value = DBNull.Value
                row.DataRow(f) = value
            Else
                Data(r, c, True).Value = value
            End If
            Sheet.Changed()
        End Sub

        ''' <summary>The cell's style with every unset value filled from its row, column and sheet.</summary>
        Public Function GetStyle(ByVal r As Integer, ByVal c As Integer) As StyleInfo
            Dim s As New StyleInfo
            If Not Contains(r, c) Then
                s.FillFrom(DefaultStyle)
                Return s
            End If
            Dim d As CellData = Data(r, c, False)
            If d IsNot Nothing Then s.FillFrom(d.Style)
            Select Case Kind
                Case AreaKind.Data
                    s.FillFrom(RowList.Items(r).Style)
                    s.FillFrom(ColumnList.Items(c).Style)
                    s.FillFrom(Sheet.AlternatingRows.ForRow(r))
                    s.FillFrom(ColumnList.Default.Style)
                Case AreaKind.RowHeader
                    s.FillFrom(ColumnList.Items(c).Style)
                Case Else
                    s.FillFrom(RowList.Items(r).Style)
            End Select
            s.FillFrom(DefaultStyle)
            Dim parent As String = s.Parent
            Dim depth As Integer = 0
            While parent IsNot Nothing AndAlso Sheet.Owner IsNot Nothing AndAlso depth < 8
                Dim ns As NamedStyle = Sheet.Owner.NamedStyles(parent)
                If ns Is Nothing Then Exit While
                s.Parent = Nothing
                s.FillFrom(ns)
                parent = If(s.Parent <> parent, s.Parent, Nothing)
                depth += 1
            End While
            Return s
        End Function

        Public Function GetCellType(ByVal r As Integer, ByVal c As Integer) As BaseCellType
            Return TryCast(GetStyle(r, c).CellType, BaseCellType)
        End Function

        Public Function GetText(ByVal r As Integer, ByVal c As Integer) As String
            If Not Contains(r, c) Then Return ""
            Dim v As Object = GetValue(r, c)
            If v Is Nothing AndAlso Kind <> AreaKind.Data Then Return AutoText(r, c)
            If Kind <> AreaKind.Data Then Return CStr(v)
            Dim ct As BaseCellType = GetCellType(r, c)
            If ct Is Nothing Then ct = GeneralType
            Return ct.Format(v)
        End Function

        Public Sub SetText(ByVal r As Integer, ByVal c As Integer, ByVal text As String)
            If Kind <> AreaKind.Data Then
                SetValue(r, c, text)
                Return
            End If
            Dim ct As BaseCellType = GetCellType(r, c)
            SetValue(r, c, If(ct Is Nothing, text, ct.Parse(text)))
        End Sub

        Private Shared ReadOnly GeneralType As New GeneralCellType

        ''' <summary>Header text nobody set: letters or numbers as the header's AutoText says.</summary>
        Private Function AutoText(ByVal r As Integer, ByVal c As Integer) As String
            Select Case Kind
                Case AreaKind.ColumnHeader
                    If r <> RowList.Count - 1 OrElse Sheet.ColumnHeader.AutoText = HeaderAutoText.Blank Then Return ""
                    If Sheet.ColumnHeader.AutoText = HeaderAutoText.Numbers Then Return (c + 1).ToString
                    Dim s As String = ""
                    Dim n As Integer = c + 1
                    While n > 0
                        s = ChrW(AscW("A"c) + (n - 1) Mod 26) & s
                        n = (n - 1) \ 26
                    End While
                    Return s
                Case AreaKind.RowHeader
                    If c <> ColumnList.Count - 1 OrElse Sheet.RowHeader.AutoText = HeaderAutoText.Blank Then Return ""
                    Return (r + 1).ToString
                Case Else
                    Return ""
            End Select
        End Function
    End Class

    ''' <summary>One cell, or a block of cells when made from Cells(row, column, row2, column2).</summary>
    Public Class Cell
        Private ReadOnly _area As CellArea
        Private ReadOnly _row, _column, _row2, _column2 As Integer

        Friend Sub New(ByVal area As CellArea, ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer)
            _area = area : _row = row : _column = column : _row2 = row2 : _column2 = column2
        End Sub

        Private Sub ForAll(ByVal action As Action(Of Integer, Integer))
            For r As Integer = _row To _row2
                For c As Integer = _column To _column2
                    If _area.Contains(r, c) Then action(r, c)
                Next
            Next
            _area.Sheet.Changed()
        End Sub

        Private Sub SetStyle(ByVal action As Action(Of StyleInfo))
            ForAll(Sub(r, c)
                       Dim d As CellData = _area.Data(r, c, True)
                       If d.Style Is Nothing Then d.Style = New StyleInfo
                       action(d.Style)
                   End Sub)
        End Sub

        Private ReadOnly Property OwnStyle As StyleInfo
            Get
                Dim d As CellData = _area.Data(_row, _column, False)
                If d Is Nothing OrElse d.Style Is Nothing Then Return New StyleInfo
                Return d.Style
            End Get
        End Property

        ''' <summary>
        ''' This stub's Cell offers only value, text, style and cell-type members. The Cell of
        ''' FarPoint Spread also has Note, Tag and Formula properties, which are absent here.
        ''' </summary>
        Public Property Value As Object
            Get
                Return _area.GetValue(_row, _column)
            End Get
            Set(ByVal value As Object)
                ForAll(Sub(r, c) _area.SetValue(r, c, value))
            End Set
        End Property

        Public Property Text As String
            Get
                Return _area.GetText(_row, _column)
            End Get
            Set(ByVal value As String)
                ForAll(Sub(r, c) _area.SetText(r, c, value))
            End Set
        End Property

        ''' <summary>The alignment in force for the cell (its own, or its row's, column's or sheet's).</summary>
        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return _area.GetStyle(_row, _column).HorizontalAlignment
            End Get
            Set(ByVal value As CellHorizontalAlignment)
                SetStyle(Sub(s) s.HorizontalAlignment = value)
            End Set
        End Property

        Public Property VerticalAlignment As CellVerticalAlignment
            Get
                Return _area.GetStyle(_row, _column).VerticalAlignment
            End Get
            Set(ByVal value As CellVerticalAlignment)
                SetStyle(Sub(s) s.VerticalAlignment = value)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return _area.GetStyle(_row, _column).BackColor
            End Get
            Set(ByVal value As Color)
                SetStyle(Sub(s) s.BackColor = value)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _area.GetStyle(_row, _column).ForeColor
            End Get
            Set(ByVal value As Color)
                SetStyle(Sub(s) s.ForeColor = value)
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _area.GetStyle(_row, _column).Font
            End Get
            Set(ByVal value As Font)
                SetStyle(Sub(s) s.Font = value)
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Return _area.GetStyle(_row, _column).Locked
            End Get
            Set(ByVal value As Boolean)
                SetStyle(Sub(s) s.Locked = value)
            End Set
        End Property

        Public Property CellType As ICellType
            Get
                Return _area.GetStyle(_row, _column).CellType
            End Get
            Set(ByVal value As ICellType)
                SetStyle(Sub(s) s.CellType = value)
            End Set
        End Property

        Public Sub ResetBackColor()
            SetStyle(Sub(s) s.ResetBackColor())
        End Sub

        Public Sub ResetForeColor()
            SetStyle(Sub(s) s.ResetForeColor())
        End Sub
    End Class

    Public Class Cells
        Private ReadOnly _area As CellArea

        Friend Sub New(ByVal area As CellArea)
            _area = area
        End Sub

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As Cell
            Get
                Return [Get](row, column)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer) As Cell
            Get
                Return [Get](row, column, row2, column2)
            End Get
        End Property

        Public Function [Get](ByVal row As Integer, ByVal column As Integer) As Cell
            Return New Cell(_area, row, column, row, column)
        End Function

        Public Function [Get](ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer) As Cell
            Return New Cell(_area, row, column, row2, column2)
        End Function
    End Class

End Namespace
