' Stand-in for the FarPoint Spread rows and columns: Row, Column and their collections. A row or
' column keeps its size, visibility, style and label; a row also keeps its cells and, when the
' sheet is bound, the DataRow it shows. Rows(a, b) and Columns(a, b) stand for a block: what is
' set on them is set on each.

Namespace FarPoint.Win.Spread

    Public MustInherit Class AxisBase
        Friend Owner As IAxisCollection
        Friend Range As List(Of AxisBase)
        Friend ReadOnly Style As New StyleInfo
        Friend Size As Single = -1
        Friend _visible As Boolean = True
        Friend _tag As Object

        ''' <summary>The item that answers reads: the first of a block, or this one.</summary>
        Friend ReadOnly Property Self As AxisBase
            Get
                Return If(Range Is Nothing OrElse Range.Count = 0, Me, Range(0))
            End Get
        End Property

        Friend Sub ForAll(ByVal action As Action(Of AxisBase))
            If Range Is Nothing Then
                action(Me)
            Else
                For Each a As AxisBase In Range
                    action(a)
                Next
            End If
            Dim o As IAxisCollection = Self.Owner
            If o IsNot Nothing Then o.Changed()
        End Sub

        ''' <summary>The height of a row or width of a column: its own, else the collection's default.</summary>
        Friend ReadOnly Property Extent As Single
            Get
                Dim s As AxisBase = Self
                If s.Size >= 0 Then Return s.Size
                Return If(s.Owner IsNot Nothing, s.Owner.DefaultSize, 20)
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Dim s As AxisBase = Self
                If s.Owner Is Nothing Then Return -1
                Return s.Owner.IndexOf(s)
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return Self._visible
            End Get
            Set(ByVal value As Boolean)
                ForAll(Sub(a) a._visible = value)
            End Set
        End Property

        Public Property Tag As Object
            Get
                Return Self._tag
            End Get
            Set(ByVal value As Object)
                ForAll(Sub(a) a._tag = value)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return Self.Style.BackColor
            End Get
            Set(ByVal value As Color)
                ForAll(Sub(a) a.Style.BackColor = value)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return Self.Style.ForeColor
            End Get
            Set(ByVal value As Color)
                ForAll(Sub(a) a.Style.ForeColor = value)
            End Set
        End Property

        Public Property Font As Font
            Get
                Return Self.Style.Font
            End Get
            Set(ByVal value As Font)
                ForAll(Sub(a) a.Style.Font = value)
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Return Self.Style.Locked
            End Get
            Set(ByVal value As Boolean)
                ForAll(Sub(a) a.Style.Locked = value)
            End Set
        End Property

        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return Self.Style.HorizontalAlignment
            End Get
            Set(ByVal value As CellHorizontalAlignment)
                ForAll(Sub(a) a.Style.HorizontalAlignment = value)
            End Set
        End Property

        Public Property VerticalAlignment As CellVerticalAlignment
            Get
                Return Self.Style.VerticalAlignment
            End Get
            Set(ByVal value As CellVerticalAlignment)
                ForAll(Sub(a) a.Style.VerticalAlignment = value)
            End Set
        End Property

        Public Property CellType As ICellType
            Get
                Return Self.Style.CellType
            End Get
            Set(ByVal value As ICellType)
                ForAll(Sub(a) a.Style.CellType = value)
            End Set
        End Property

        Public Property VisualStyles As VisualStyles
            Get
                Return Self.Style.VisualStyles
            End Get
            Set(ByVal value As VisualStyles)
                ForAll(Sub(a) a.Style.VisualStyles = value)
            End Set
        End Property

    End Class

    Public Class Row
        Inherits AxisBase

        ''' <summary>The cells of this row, by column.</summary>
        Friend ReadOnly Cells As New Dictionary(Of AxisBase, CellData)
        ''' <summary>The row of the bound table this row shows, or Nothing.</summary>
        Friend DataRow As DataRow
        ''' <summary>Hidden by a column's row filter.</summary>
        Friend FilteredOut As Boolean

        Public Property Height As Single
            Get
                Return Extent
            End Get
            Set(ByVal value As Single)
                ForAll(Sub(a) a.Size = value)
            End Set
        End Property
    End Class

    Public Class Column
        Inherits AxisBase

        Friend _dataField As String
        ''' <summary>A click on the header sorts the rows by this column.</summary>
        Friend _allowAutoSort As Boolean
        Friend _allowAutoFilter As Boolean

        Public Property Width As Single
            Get
                Return Extent
            End Get
            Set(ByVal value As Single)
                ForAll(Sub(a) a.Size = value)
            End Set
        End Property

        ''' <summary>The column of the bound table this column shows.</summary>
        Public Property DataField As String
            Get
                Return DirectCast(Self, Column)._dataField
            End Get
            Set(ByVal value As String)
                ForAll(Sub(a) DirectCast(a, Column)._dataField = value)
            End Set
        End Property

        ''' <summary>The header offers a list of the column's values to filter the rows by.</summary>
        Public Property AllowAutoFilter As Boolean
            Get
                Return DirectCast(Self, Column)._allowAutoFilter
            End Get
            Set(ByVal value As Boolean)
                ForAll(Sub(a)
                           Dim c As Column = DirectCast(a, Column)
                           c._allowAutoFilter = value
                           Dim o As Columns = TryCast(c.Owner, Columns)
                           If Not value AndAlso o IsNot Nothing AndAlso o.Sheet IsNot Nothing Then o.Sheet.RowFilter.Clear(c)
                       End Sub)
            End Set
        End Property

        ''' <summary>The text of the column's header cell (its lowest header row).</summary>
        Friend ReadOnly Property Label As String
            Get
                Dim o As Columns = TryCast(Self.Owner, Columns)
                If o Is Nothing OrElse o.IsHeader OrElse o.Sheet.ColumnHeader.RowCount = 0 Then Return ""
                Return o.Sheet.ColumnHeader.Cells(o.Sheet.ColumnHeader.RowCount - 1, Index).Text
            End Get
        End Property

        ''' <summary>The width that shows the header and every cell of the column unclipped.</summary>
        Public Function GetPreferredWidth() As Single
            Dim o As Columns = TryCast(Self.Owner, Columns)
            If o Is Nothing Then Return Width
            Return o.Sheet.PreferredWidth(Index, o.IsHeader)
        End Function
    End Class

    ''' <summary>What a row or column needs from the collection holding it.</summary>
    Friend Interface IAxisCollection
        Function IndexOf(ByVal item As AxisBase) As Integer
        ReadOnly Property DefaultSize As Single
        Sub Changed()
    End Interface

    Public MustInherit Class AxisCollection(Of T As {AxisBase, New})
        Implements IAxisCollection, IEnumerable(Of T)

        Friend ReadOnly Items As New List(Of T)
        Friend ReadOnly Sheet As SheetView
        ''' <summary>True for the rows of a column header or the columns of a row header.</summary>
        Friend ReadOnly IsHeader As Boolean
        Private ReadOnly _default As New T
        Private ReadOnly _defaultSize As Single

        Friend Sub New(ByVal sheet As SheetView, ByVal isHeader As Boolean, ByVal defaultSize As Single)
            Me.Sheet = sheet
            Me.IsHeader = isHeader
            _defaultSize = defaultSize
        End Sub

        ''' <summary>Brings a bound sheet's rows up to date before they are read.</summary>
        Friend Overridable Sub Sync()
        End Sub

        ''' <summary>The settings every row or column starts from; its size is the default size.</summary>
        Public ReadOnly Property [Default] As T
            Get
                Return _default
            End Get
        End Property

        Friend ReadOnly Property DefaultSize As Single Implements IAxisCollection.DefaultSize
            Get
                Return If(_default.Size >= 0, _default.Size, _defaultSize)
            End Get
        End Property

        Public Property Count As Integer
            Get
                Sync()
                Return Items.Count
            End Get
            Set(ByVal value As Integer)
                Sync()
                If value < 0 Then value = 0
                If value > Items.Count Then
                    Add(Items.Count, value - Items.Count)
                ElseIf value < Items.Count Then
                    Remove(value, Items.Count - value)
                End If
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return [Get](index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal first As Integer, ByVal last As Integer) As T
            Get
                Return [Get](first, last)
            End Get
        End Property

        ''' <summary>The row or column at index; one outside the sheet is a loose one that changes nothing.</summary>
        Public Function [Get](ByVal index As Integer) As T
            Sync()
            If index >= 0 AndAlso index < Items.Count Then Return Items(index)
            Return New T
        End Function

        Friend Function [Get](ByVal first As Integer, ByVal last As Integer) As T
            Sync()
            Dim block As New T
            block.Range = New List(Of AxisBase)
            For i As Integer = Math.Max(0, first) To Math.Min(last, Items.Count - 1)
                block.Range.Add(Items(i))
            Next
            If block.Range.Count = 0 Then block.Range = Nothing
            Return block
        End Function

        Public Overridable Sub Add(ByVal index As Integer, ByVal count As Integer)
            Sync()
            index = Math.Max(0, Math.Min(index, Items.Count))
            For i As Integer = 0 To count - 1
                Dim a As New T
                a.Owner = Me
                Items.Insert(index + i, a)
            Next
            Changed()
        End Sub

        Public Overridable Sub Remove(ByVal index As Integer, ByVal count As Integer)
            Sync()
            If index < 0 OrElse index >= Items.Count Then Return
            count = Math.Min(count, Items.Count - index)
            For i As Integer = index To index + count - 1
                Items(i).Owner = Nothing
            Next
            Items.RemoveRange(index, count)
            Changed()
        End Sub

        Friend Function IndexOf(ByVal item As AxisBase) As Integer Implements IAxisCollection.IndexOf
            Return Items.IndexOf(TryCast(item, T))
        End Function

        Friend Overridable Sub Changed() Implements IAxisCollection.Changed
            If Sheet IsNot Nothing Then Sheet.Changed()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Sync()
            Return Items.ToList.GetEnumerator
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Rows
        Inherits AxisCollection(Of Row)

        Friend Sub New(ByVal sheet As SheetView, ByVal isHeader As Boolean)
            MyBase.New(sheet, isHeader, 20)
        End Sub

        Friend Overrides Sub Sync()
            If Not IsHeader AndAlso Sheet IsNot Nothing Then Sheet.EnsureSynced()
        End Sub
    End Class

    Public Class Columns
        Inherits AxisCollection(Of Column)

        Friend Sub New(ByVal sheet As SheetView, ByVal isHeader As Boolean)
            MyBase.New(sheet, isHeader, If(isHeader, 40, 60))
        End Sub

        ''' <summary>The column known by a name: its Tag, else its DataField, else its header text.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Column
            Get
                Sync()
                For Each pick As Func(Of Column, String) In {Function(c As Column) TryCast(c._tag, String), Function(c As Column) c._dataField, Function(c As Column) c.Label}
                    For Each c As Column In Items
                        If String.Equals(pick(c), name, StringComparison.OrdinalIgnoreCase) Then Return c
                    Next
                Next
                Return New Column
            End Get
        End Property
    End Class

End Namespace
