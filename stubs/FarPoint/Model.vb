' Stand-in for the FarPoint Spread sheet models: cell ranges, the selection's anchor and lead,
' header spans, sort keys and the grouping data model.

Namespace FarPoint.Win.Spread.Model

    ''' <summary>A block of cells. A Column (Row) of -1 with a count of -1 means whole rows (columns).</summary>
    Public Class CellRange
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property RowCount As Integer
        Public ReadOnly Property ColumnCount As Integer

        Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            _Row = row : _Column = column : _RowCount = rowCount : _ColumnCount = columnCount
        End Sub

        Friend Function Contains(ByVal r As Integer, ByVal c As Integer) As Boolean
            Dim inRows As Boolean = Row = -1 OrElse (r >= Row AndAlso r < Row + RowCount)
            Dim inCols As Boolean = Column = -1 OrElse (c >= Column AndAlso c < Column + ColumnCount)
            Return inRows AndAlso inCols
        End Function
    End Class

    ''' <summary>The data model of a sheet whose rows are grouped; TargetModel is the model it groups.</summary>
    Public Class GroupDataModel
        Public ReadOnly Property TargetModel As Object

        Public Sub New(ByVal targetModel As Object)
            _TargetModel = targetModel
        End Sub
    End Class

End Namespace

Namespace FarPoint.Win.Spread

    ''' <summary>One sort key: a column (or row) index, the direction and the comparer to use.</summary>
    Public Class SortInfo
        Friend ReadOnly Index As Integer
        Friend ReadOnly Ascending As Boolean
        Friend ReadOnly Comparer As Collections.IComparer

        Friend Sub New(ByVal index As Integer, ByVal ascending As Boolean)
            Me.New(index, ascending, Nothing)
        End Sub

        Public Sub New(ByVal index As Integer, ByVal ascending As Boolean, ByVal comparer As Collections.IComparer)
            Me.Index = index : Me.Ascending = ascending : Me.Comparer = comparer
        End Sub
    End Class

    ''' <summary>Where a selection starts (anchor) and ends (lead); the active cell when none.</summary>
    Public Class SelectionModel
        Private ReadOnly _sheet As SheetView

        Friend Sub New(ByVal sheet As SheetView)
            _sheet = sheet
        End Sub

        Private Function Range() As Model.CellRange
            Dim r As Model.CellRange = _sheet.GetSelection(_sheet.SelectionCount - 1)
            If r Is Nothing Then Return New Model.CellRange(_sheet.ActiveRowIndex, _sheet.ActiveColumnIndex, 1, 1)
            Return r
        End Function

        Public ReadOnly Property AnchorRow As Integer
            Get
                Dim r As Model.CellRange = Range()
                Return If(r.Row = -1, 0, r.Row)
            End Get
        End Property

        Public ReadOnly Property AnchorColumn As Integer
            Get
                Dim r As Model.CellRange = Range()
                Return If(r.Column = -1, 0, r.Column)
            End Get
        End Property

        Public ReadOnly Property LeadRow As Integer
            Get
                Dim r As Model.CellRange = Range()
                Return If(r.Row = -1, _sheet.RowCount - 1, r.Row + r.RowCount - 1)
            End Get
        End Property

        Public ReadOnly Property LeadColumn As Integer
            Get
                Dim r As Model.CellRange = Range()
                Return If(r.Column = -1, _sheet.ColumnCount - 1, r.Column + r.ColumnCount - 1)
            End Get
        End Property
    End Class

    ''' <summary>Header cells joined across rows and columns.</summary>
    Public Class SpanModel
        Private ReadOnly _area As CellArea

        Friend Sub New(ByVal area As CellArea)
            _area = area
        End Sub

        Public Sub Add(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            Dim d As CellData = _area.Data(row, column, True)
            If d Is Nothing Then Return
            d.RowSpan = Math.Max(1, rowCount)
            d.ColumnSpan = Math.Max(1, columnCount)
            _area.Sheet.Changed()
        End Sub
    End Class

    Public Class SheetViewModels
        Private ReadOnly _sheet As SheetView
        Private _data As Object

        Friend Sub New(ByVal sheet As SheetView)
            _sheet = sheet
            _data = sheet.DataArea
            Selection = New SelectionModel(sheet)
        End Sub

        Public ReadOnly Property Selection As SelectionModel

        Public ReadOnly Property ColumnHeaderSpan As SpanModel
            Get
                Return New SpanModel(_sheet.ColumnHeader.Area)
            End Get
        End Property

        ''' <summary>The sheet's data model: the sheet's own cells, or a GroupDataModel over them.</summary>
        Public Property Data As Object
            Get
                Return _data
            End Get
            Set(ByVal value As Object)
                _data = If(value, _sheet.DataArea)
                _sheet.Changed()
            End Set
        End Property
    End Class

End Namespace
