' Stand-in for the FarPoint Spread sheet (SheetView) and its headers: rows and columns of cells,
' header cells, styles, the active cell and selections, sorting, row filters, and binding to a
' DataTable or DataView whose changes the sheet follows.

Namespace FarPoint.Win.Spread

    ''' <summary>What the column header and the row header share: their cells, style and look.</summary>
    Public MustInherit Class HeaderBase
        Friend ReadOnly Area As CellArea
        Private ReadOnly _cells As Cells
        Private _visible As Boolean

        Friend Sub New(ByVal area As CellArea, ByVal visible As Boolean, ByVal autoText As HeaderAutoText)
            Me.Area = area
            _cells = New Cells(area)
            _visible = visible
            Me.AutoText = autoText
        End Sub

        Public ReadOnly Property Rows As Rows
            Get
                Return Area.RowList
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return Area.ColumnList
            End Get
        End Property

        Public ReadOnly Property Cells As Cells
            Get
                Return _cells
            End Get
        End Property

        Public ReadOnly Property DefaultStyle As StyleInfo
            Get
                Return Area.DefaultStyle
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                Area.Sheet.Changed()
            End Set
        End Property

        Public Property AutoText As HeaderAutoText
        Public Property HorizontalGridLine As GridLine = New GridLine(GridLineType.Flat, Color.Gray)
        Public Property VerticalGridLine As GridLine = New GridLine(GridLineType.Flat, Color.Gray)
    End Class

    ''' <summary>The column header (or footer) rows above (below) the cells.</summary>
    Public Class ColumnHeader
        Inherits HeaderBase

        Friend Sub New(ByVal sheet As SheetView, ByVal kind As AreaKind, ByVal visible As Boolean)
            MyBase.New(New CellArea(sheet, kind, New Rows(sheet, True), sheet.ColumnList, New StyleInfo With {.Changed = AddressOf sheet.Changed}),
                       visible, HeaderAutoText.Letters)
            Rows.Add(0, 1)
        End Sub

        Public Property RowCount As Integer
            Get
                Return Rows.Count
            End Get
            Set(ByVal value As Integer)
                Rows.Count = value
            End Set
        End Property
    End Class

    ''' <summary>The row header columns left of the cells.</summary>
    Public Class RowHeader
        Inherits HeaderBase

        Friend Sub New(ByVal sheet As SheetView)
            MyBase.New(New CellArea(sheet, AreaKind.RowHeader, sheet.RowList, New Columns(sheet, True), New StyleInfo With {.Changed = AddressOf sheet.Changed}),
                       True, HeaderAutoText.Numbers)
            Columns.Add(0, 1)
        End Sub

        Public Property ColumnCount As Integer
            Get
                Return Columns.Count
            End Get
            Set(ByVal value As Integer)
                Columns.Count = value
            End Set
        End Property
    End Class

    ''' <summary>Which rows a column's header filter hides.</summary>
    Public Class RowFilter
        Private ReadOnly _sheet As SheetView
        ''' <summary>The text a filtered column's cells must show, by column.</summary>
        Friend ReadOnly Criteria As New Dictionary(Of Column, String)

        Friend Sub New(ByVal sheet As SheetView)
            _sheet = sheet
        End Sub

        Public Function IsRowFilteredOut(ByVal row As Integer) As Boolean
            Return _sheet.Rows.Get(row).FilteredOut
        End Function

        Friend Sub Filter(ByVal column As Column, ByVal text As String)
            If text Is Nothing Then
                Criteria.Remove(column)
            Else
                Criteria(column) = text
            End If
            Apply()
        End Sub

        Friend Sub Clear(ByVal column As Column)
            If Criteria.Remove(column) Then Apply()
        End Sub

        Friend Sub Apply()
            Dim rows As List(Of Row) = _sheet.RowList.Items
            Dim cols As List(Of Column) = _sheet.ColumnList.Items
            For r As Integer = 0 To rows.Count - 1
                Dim out As Boolean = False
                For Each kv As KeyValuePair(Of Column, String) In Criteria
                    Dim c As Integer = cols.IndexOf(kv.Key)
                    If c >= 0 AndAlso _sheet.DataArea.GetText(r, c) <> kv.Value Then out = True : Exit For
                Next
                rows(r).FilteredOut = out
            Next
            _sheet.Changed()
        End Sub
    End Class

    ''' <summary>Grouping settings of a sheet (the group bar and its levels).</summary>
    Public Class GroupBarInfo
        Public Property Visible As Boolean
        Public Property BackColor As Color = SystemColors.ControlDark
    End Class

    Public Class GroupInfo
        Public Property BackColor As Color
        Public Property IndentColor As Color
    End Class

    Public Class SheetView
        Implements ISupportInitialize

        Friend Owner As FpSpread
        Friend ReadOnly RowList As Rows
        Friend ReadOnly ColumnList As Columns
        Friend ReadOnly DataArea As CellArea
        Private _cells As Cells
        Private _columnHeader As ColumnHeader
        Private _columnFooter As ColumnHeader
        Private _rowHeader As RowHeader
        Private _defaultStyle As StyleInfo
        Private _alternatingRows As AlternatingRows
        Private _rowFilter As RowFilter
        Private _models As SheetViewModels
        Private _activeSkin As SheetSkin
        Private _updating As Integer
        Friend ReadOnly Selections As New List(Of CellRange)
        Friend ActiveRowField As Integer
        Friend ActiveColumnField As Integer
        ''' <summary>First scrolled row and column shown after the frozen ones.</summary>
        Friend TopRow As Integer
        Friend LeftColumn As Integer

        Public Sub New()
            RowList = New Rows(Me, False)
            ColumnList = New Columns(Me, False)
            _defaultStyle = New StyleInfo With {.Changed = AddressOf Changed}
            DataArea = New CellArea(Me, AreaKind.Data, RowList, ColumnList, _defaultStyle)
            Init()
        End Sub

        Private Sub Init()
            _cells = New Cells(DataArea)
            _columnHeader = New ColumnHeader(Me, AreaKind.ColumnHeader, True)
            _columnFooter = New ColumnHeader(Me, AreaKind.ColumnFooter, False)
            _rowHeader = New RowHeader(Me)
            _alternatingRows = New AlternatingRows(AddressOf Changed)
            _rowFilter = New RowFilter(Me)
            _models = New SheetViewModels(Me)
            SheetCornerStyle = New StyleInfo
            ColumnFooterSheetCornerStyle = New StyleInfo
        End Sub

        ''' <summary>Back to an empty sheet with default settings (bindings and rows dropped).</summary>
        Public Sub Reset()
            DataSource = Nothing
            RowList.Count = 0
            ColumnList.Count = 0
            _defaultStyle.Clear()
            Init()
            Selections.Clear()
            ActiveRowField = 0 : ActiveColumnField = 0 : TopRow = 0 : LeftColumn = 0
            OperationMode = OperationMode.Normal
            SelectionUnit = SelectionUnit.Cell
            SelectionPolicy = SelectionPolicy.MultiRange
            Changed()
        End Sub

        Public Property SheetName As String = "Sheet1"
        Public Property ReferenceStyle As ReferenceStyle
        Public Property AutoUpdateNotes As Boolean
        ''' <summary>With Protect on (the default), locked cells cannot be edited.</summary>
        Public Property Protect As Boolean = True
        Public Property OperationMode As OperationMode
        Public Property SelectionUnit As SelectionUnit
        Public Property SelectionPolicy As SelectionPolicy = SelectionPolicy.MultiRange
        Public Property SelectionStyle As SelectionStyles = SelectionStyles.Both
        Public Property SelectionBackColor As Color = Color.FromArgb(60, SystemColors.Highlight)
        Public Property SelectionForeColor As Color = Color.Empty
        Public Property GrayAreaBackColor As Color = SystemColors.ControlDark
        Public Property SheetCornerStyle As StyleInfo
        Public Property ColumnFooterSheetCornerStyle As StyleInfo
        Public Property SheetCornerStyleName As String
        Public Property HorizontalGridLine As GridLine = New GridLine(GridLineType.Flat, Color.LightGray)
        Public Property VerticalGridLine As GridLine = New GridLine(GridLineType.Flat, Color.LightGray)
        Public Property SheetCornerVerticalGridLine As GridLine
        Public Property ColumnHeaderVerticalGridLine As GridLine
        Public Property DataAutoSizeColumns As Boolean = True
        Public Property PrintInfo As PrintInfo = New PrintInfo
        Public Property AllowGroup As Boolean
        Public Property GroupBarVisible As Boolean
        Public Property GroupMaximumLevel As Integer
        Public Property GroupingPolicy As GroupingPolicy
        Public ReadOnly Property GroupBarInfo As New GroupBarInfo
        Public ReadOnly Property GroupInfos As New List(Of GroupInfo)

        Public Property FrozenColumnCount As Integer
            Get
                Return _frozenColumns
            End Get
            Set(ByVal value As Integer)
                _frozenColumns = Math.Max(0, value) : Changed()
            End Set
        End Property
        Private _frozenColumns As Integer

        Public Property FrozenRowCount As Integer
            Get
                Return _frozenRows
            End Get
            Set(ByVal value As Integer)
                _frozenRows = Math.Max(0, value) : Changed()
            End Set
        End Property
        Private _frozenRows As Integer

        Public Property ZoomFactor As Single
            Get
                Return _zoom
            End Get
            Set(ByVal value As Single)
                _zoom = Math.Max(0.1F, Math.Min(4.0F, value)) : Changed()
            End Set
        End Property
        Private _zoom As Single = 1.0F

        Public Property ActiveSkin As SheetSkin
            Get
                Return _activeSkin
            End Get
            Set(ByVal value As SheetSkin)
                _activeSkin = value
                If value IsNot Nothing Then value.Apply(Me)
            End Set
        End Property

        Public ReadOnly Property Rows As Rows
            Get
                Return RowList
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return ColumnList
            End Get
        End Property

        Public ReadOnly Property Cells As Cells
            Get
                Return _cells
            End Get
        End Property

        Public Property RowCount As Integer
            Get
                Return RowList.Count
            End Get
            Set(ByVal value As Integer)
                RowList.Count = value
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return ColumnList.Count
            End Get
            Set(ByVal value As Integer)
                ColumnList.Count = value
            End Set
        End Property

        Public ReadOnly Property ColumnHeader As ColumnHeader
            Get
                Return _columnHeader
            End Get
        End Property

        Public ReadOnly Property ColumnFooter As ColumnHeader
            Get
                Return _columnFooter
            End Get
        End Property

        Public ReadOnly Property RowHeader As RowHeader
            Get
                Return _rowHeader
            End Get
        End Property

        Public Property RowHeaderVisible As Boolean
            Get
                Return _rowHeader.Visible
            End Get
            Set(ByVal value As Boolean)
                _rowHeader.Visible = value
            End Set
        End Property

        Public Property RowHeaderColumnCount As Integer
            Get
                Return _rowHeader.ColumnCount
            End Get
            Set(ByVal value As Integer)
                _rowHeader.ColumnCount = value
            End Set
        End Property

        Public ReadOnly Property DefaultStyle As StyleInfo
            Get
                Return _defaultStyle
            End Get
        End Property

        Public ReadOnly Property AlternatingRows As AlternatingRows
            Get
                Return _alternatingRows
            End Get
        End Property

        Public ReadOnly Property RowFilter As RowFilter
            Get
                Return _rowFilter
            End Get
        End Property

        Public ReadOnly Property Models As SheetViewModels
            Get
                Return _models
            End Get
        End Property

        Public Function GetText(ByVal row As Integer, ByVal column As Integer) As String
            Return DataArea.GetText(row, column)
        End Function

#Region " Active cell and selections "

        Public Property ActiveRowIndex As Integer
            Get
                Return ActiveRowField
            End Get
            Set(ByVal value As Integer)
                SetActiveCell(value, ActiveColumnField)
            End Set
        End Property

        Public Property ActiveColumnIndex As Integer
            Get
                Return ActiveColumnField
            End Get
            Set(ByVal value As Integer)
                SetActiveCell(ActiveRowField, value)
            End Set
        End Property

        Public ReadOnly Property ActiveCell As Cell
            Get
                Return _cells(ActiveRowField, ActiveColumnField)
            End Get
        End Property

        Public ReadOnly Property ActiveRow As Row
            Get
                Return RowList.Get(ActiveRowField)
            End Get
        End Property

        Public Sub SetActiveCell(ByVal row As Integer, ByVal column As Integer)
            ActiveRowField = row
            ActiveColumnField = column
            If SelectionUnit = SelectionUnit.Row OrElse OperationMode = OperationMode.RowMode OrElse
               OperationMode = OperationMode.SingleSelect Then
                Selections.Clear()
                If row >= 0 AndAlso row < RowList.Count Then Selections.Add(New CellRange(row, -1, 1, -1))
            End If
            Changed()
        End Sub

        Public Function GetSelection(ByVal index As Integer) As CellRange
            If index < 0 OrElse index >= Selections.Count Then Return Nothing
            Return Selections(index)
        End Function

        Friend ReadOnly Property SelectionCount As Integer
            Get
                Return Selections.Count
            End Get
        End Property

        Public Sub AddSelection(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            If SelectionPolicy = SelectionPolicy.Single OrElse SelectionPolicy = SelectionPolicy.Range Then Selections.Clear()
            Selections.Add(New CellRange(row, column, rowCount, columnCount))
            Changed()
        End Sub

        Friend Function IsSelected(ByVal row As Integer, ByVal column As Integer) As Boolean
            For Each r As CellRange In Selections
                If r.Contains(row, column) Then Return True
            Next
            Return False
        End Function

#End Region

#Region " Updates "

        Friend Sub BeginUpdate()
            _updating += 1
        End Sub

        Friend Sub EndUpdate()
            _updating -= 1
            Changed()
        End Sub

        ''' <summary>Asks the grid showing this sheet to draw it again.</summary>
        Friend Sub Changed()
            If _updating > 0 OrElse Owner Is Nothing Then Return
            Owner.SheetChanged(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

#End Region

#Region " Data binding "

        Private _dataSource As Object
        Private _view As DataView
        Private _dirty As Boolean
        Private _columnsDirty As Boolean
        Private ReadOnly _syncLock As New Object

        ''' <summary>
        ''' A DataTable (through its DefaultView), DataView or DataSet (its first table) whose rows
        ''' become the sheet's rows and whose columns become its columns. The sheet follows the
        ''' rows added, removed, changed and re-sorted in it.
        ''' </summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                If _view IsNot Nothing Then RemoveHandler _view.ListChanged, AddressOf View_ListChanged
                _view = Nothing
                _dataSource = value
                SortKeys = Nothing
                _rowFilter.Criteria.Clear()
                If TypeOf value Is DataView Then
                    _view = DirectCast(value, DataView)
                ElseIf TypeOf value Is DataTable Then
                    _view = DirectCast(value, DataTable).DefaultView
                ElseIf TypeOf value Is DataSet AndAlso DirectCast(value, DataSet).Tables.Count > 0 Then
                    _view = DirectCast(value, DataSet).Tables(0).DefaultView
                End If
                For Each r As Row In RowList.Items
                    r.Owner = Nothing
                Next
                RowList.Items.Clear()
                If _view Is Nothing Then
                    If value Is Nothing Then ColumnList.Count = 0
                Else
                    AddHandler _view.ListChanged, AddressOf View_ListChanged
                    BuildColumns()
                    _dirty = True
                    EnsureSynced()
                    If DataAutoSizeColumns Then
                        For c As Integer = 0 To ColumnList.Items.Count - 1
                            ColumnList.Items(c).Size = Math.Min(300, PreferredWidth(c, False))
                        Next
                    End If
                End If
                Selections.Clear()
                ActiveRowField = 0 : ActiveColumnField = 0 : TopRow = 0 : LeftColumn = 0
                Changed()
            End Set
        End Property

        ''' <summary>One column per column of the bound table, headed by its name.</summary>
        Private Sub BuildColumns()
            _columnsDirty = False
            Dim old As New Dictionary(Of String, Column)(StringComparer.OrdinalIgnoreCase)
            For Each c As Column In ColumnList.Items
                If c._dataField IsNot Nothing AndAlso Not old.ContainsKey(c._dataField) Then old(c._dataField) = c
            Next
            Dim fresh As Boolean = old.Count = 0 OrElse RowList.Items.Count = 0
            ColumnList.Items.Clear()
            For Each dc As DataColumn In _view.Table.Columns
                Dim col As Column = Nothing
                If fresh OrElse Not old.TryGetValue(dc.ColumnName, col) Then
                    col = New Column
                    col._dataField = dc.ColumnName
                End If
                col.Owner = ColumnList
                ColumnList.Items.Add(col)
            Next
            If _columnHeader.RowCount = 0 Then _columnHeader.RowCount = 1
            For c As Integer = 0 To ColumnList.Items.Count - 1
                _columnHeader.Area.Data(_columnHeader.RowCount - 1, c, True).Value = ColumnList.Items(c)._dataField
            Next
        End Sub

        Private Sub View_ListChanged(ByVal sender As Object, ByVal e As ComponentModel.ListChangedEventArgs)
            Select Case e.ListChangedType
                Case ComponentModel.ListChangedType.ItemChanged
                Case ComponentModel.ListChangedType.PropertyDescriptorAdded, ComponentModel.ListChangedType.PropertyDescriptorDeleted,
                     ComponentModel.ListChangedType.PropertyDescriptorChanged
                    _columnsDirty = True
                    _dirty = True
                Case Else
                    _dirty = True
            End Select
            Changed()
        End Sub

        ''' <summary>
        ''' Brings the rows in line with the bound view: one row per row of the view in its order,
        ''' keeping each row's own settings, then the sheet's sort and filters are applied again.
        ''' </summary>
        Friend Sub EnsureSynced()
            If Not _dirty OrElse _view Is Nothing Then Return
            SyncLock _syncLock
                If Not _dirty Then Return
                _dirty = False
                Try
                    If _columnsDirty Then BuildColumns()
                    Dim existing As New Dictionary(Of DataRow, Row)
                    Dim unbound As New List(Of KeyValuePair(Of Integer, Row))
                    For i As Integer = 0 To RowList.Items.Count - 1
                        Dim r As Row = RowList.Items(i)
                        If r.DataRow Is Nothing Then
                            unbound.Add(New KeyValuePair(Of Integer, Row)(i, r))
                        ElseIf Not existing.ContainsKey(r.DataRow) Then
                            existing(r.DataRow) = r
                        End If
                    Next
                    Dim list As New List(Of Row)(_view.Count)
                    For i As Integer = 0 To _view.Count - 1
                        Dim dr As DataRow = _view(i).Row
                        Dim r As Row = Nothing
                        If existing.TryGetValue(dr, r) Then
                            existing.Remove(dr)
                        Else
                            r = New Row With {.DataRow = dr, .Owner = RowList}
                        End If
                        list.Add(r)
                    Next
                    ' Rows added to the sheet itself keep their places among the bound ones.
                    For Each kv As KeyValuePair(Of Integer, Row) In unbound
                        list.Insert(Math.Min(kv.Key, list.Count), kv.Value)
                    Next
                    For Each r As Row In existing.Values
                        r.Owner = Nothing
                    Next
                    RowList.Items.Clear()
                    RowList.Items.AddRange(list)
                    If SortKeys IsNot Nothing Then SortItems(0, RowList.Items.Count, SortKeys)
                    If _rowFilter.Criteria.Count > 0 Then _rowFilter.Apply()
                Catch ex As InvalidOperationException
                    _dirty = True
                Catch ex As IndexOutOfRangeException
                    _dirty = True
                End Try
            End SyncLock
        End Sub

#End Region

#Region " Sorting "

        ''' <summary>The sort kept from the last AutoSortColumn or SortRange, applied again after changes.</summary>
        Friend SortKeys As SortInfo()
        Friend SortedColumn As Integer = -1
        Friend SortedAscending As Boolean

        Public Sub SetColumnAllowAutoSort(ByVal column As Integer, ByVal value As Boolean)
            If column = -1 Then
                For Each c As Column In ColumnList.Items
                    c._allowAutoSort = value
                Next
            Else
                ColumnList.Get(column)._allowAutoSort = value
            End If
        End Sub

        Public Sub AutoSortColumn(ByVal column As Integer)
            AutoSortColumn(column, If(SortedColumn = column, Not SortedAscending, True))
        End Sub

        ''' <summary>Sorts every row by the column, and keeps them so sorted as the data changes.</summary>
        Public Sub AutoSortColumn(ByVal column As Integer, ByVal ascending As Boolean)
            EnsureSynced()
            SortedColumn = column
            SortedAscending = ascending
            SortKeys = {New SortInfo(column, ascending)}
            SortItems(0, RowList.Items.Count, SortKeys)
            If _rowFilter.Criteria.Count > 0 Then _rowFilter.Apply()
            Changed()
        End Sub

        ''' <summary>The place in the bound view (the model) of the row shown at viewRow; unbound rows keep theirs.</summary>
        Public Function GetModelRowFromViewRow(ByVal viewRow As Integer) As Integer
            EnsureSynced()
            Dim r As Row = RowList.Items(viewRow)
            If _view Is Nothing OrElse r.DataRow Is Nothing Then Return viewRow
            For i As Integer = 0 To _view.Count - 1
                If _view(i).Row Is r.DataRow Then Return i
            Next
            Return viewRow
        End Function

        ''' <summary>Sorts the rows row..row+rowCount-1 by the given keys (byRows), or the columns by rows.</summary>
        Public Sub SortRange(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer,
                             ByVal byRows As Boolean, ByVal sortInfo As SortInfo())
            EnsureSynced()
            Dim keys As SortInfo() = sortInfo.Where(Function(s) s IsNot Nothing).ToArray
            ' With byRows False this stub returns without sorting anything, unlike Spread, which
            ' then sorts the columns of the range by the given keys.
            If keys.Length = 0 OrElse Not byRows Then Return
            row = Math.Max(0, row)
            SortItems(row, Math.Min(rowCount, RowList.Items.Count - row), keys)
            If row = 0 AndAlso rowCount >= RowList.Items.Count Then SortKeys = keys
            If keys.Length > 0 Then SortedColumn = keys(0).Index : SortedAscending = keys(0).Ascending
            Changed()
        End Sub

        Private Sub SortItems(ByVal start As Integer, ByVal count As Integer, ByVal keys As SortInfo())
            If count < 2 Then Return
            Dim cols As List(Of Column) = ColumnList.Items
            Dim part As List(Of Row) = RowList.Items.GetRange(start, count)
            Dim index As New Dictionary(Of Row, Integer)
            For i As Integer = 0 To part.Count - 1
                index(part(i)) = start + i
            Next
            Dim cmp As Comparison(Of Row) =
                Function(a, b)
                    For Each k As SortInfo In keys
                        If k.Index < 0 OrElse k.Index >= cols.Count Then Continue For
                        Dim va As Object = DataArea.GetValue(index(a), k.Index)
                        Dim vb As Object = DataArea.GetValue(index(b), k.Index)
                        Dim r As Integer = CompareValues(va, vb, k.Comparer)
                        If r <> 0 Then Return If(k.Ascending, r, -r)
                    Next
                    Return index(a).CompareTo(index(b))
                End Function
            part.Sort(cmp)
            For i As Integer = 0 To part.Count - 1
                RowList.Items(start + i) = part(i)
            Next
        End Sub

        ''' <summary>Blanks first, then numbers by value, dates by time, the rest by text.</summary>
        Friend Shared Function CompareValues(ByVal a As Object, ByVal b As Object, ByVal comparer As Collections.IComparer) As Integer
            Dim na As Boolean = a Is Nothing OrElse IsDBNull(a)
            Dim nb As Boolean = b Is Nothing OrElse IsDBNull(b)
            If na OrElse nb Then Return If(na, 0, 1) - If(nb, 0, 1)
            If TypeOf a Is DateTime AndAlso TypeOf b Is DateTime Then Return DirectCast(a, DateTime).CompareTo(DirectCast(b, DateTime))
            If IsNumeric(a) AndAlso IsNumeric(b) AndAlso Not TypeOf a Is String AndAlso Not TypeOf b Is String Then
                Return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b))
            End If
            If comparer IsNot Nothing AndAlso a.GetType Is b.GetType Then
                Try
                    Return comparer.Compare(a, b)
                Catch ex As ArgumentException
                End Try
            End If
            Return String.Compare(a.ToString, b.ToString, StringComparison.CurrentCultureIgnoreCase)
        End Function

#End Region

        ''' <summary>The width that shows a column's header and cells unclipped.</summary>
        Friend Function PreferredWidth(ByVal column As Integer, ByVal rowHeader As Boolean) As Single
            Dim font As Font = If(_defaultStyle.Font, If(Owner IsNot Nothing, Owner.Font, Control.DefaultFont))
            Dim w As Integer = 20
            If rowHeader Then
                For r As Integer = 0 To Math.Min(RowList.Items.Count, 100) - 1
                    w = Math.Max(w, TextRenderer.MeasureText(_rowHeader.Area.GetText(r, column), font).Width + 6)
                Next
                Return w
            End If
            For r As Integer = 0 To _columnHeader.RowCount - 1
                Dim hf As Font = If(_columnHeader.Area.GetStyle(r, column).Font, font)
                w = Math.Max(w, TextRenderer.MeasureText(_columnHeader.Area.GetText(r, column), hf).Width + 10)
            Next
            For r As Integer = 0 To Math.Min(RowList.Items.Count, 100) - 1
                w = Math.Max(w, TextRenderer.MeasureText(DataArea.GetText(r, column), font).Width + 6)
            Next
            Return w
        End Function

    End Class

End Namespace
