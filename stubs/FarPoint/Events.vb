' Stand-in for the FarPoint Spread event arguments: which cell was clicked, left or entered, which
' cell's editor notified, which column was filtered.

Namespace FarPoint.Win.Spread

    Public Class CellClickEventArgs
        Inherits EventArgs

        Public ReadOnly Property View As SheetView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property X As Integer
        Public ReadOnly Property Y As Integer
        Public ReadOnly Property Button As MouseButtons
        Public ReadOnly Property ColumnHeader As Boolean
        Public ReadOnly Property RowHeader As Boolean
        Public Property Cancel As Boolean

        Public Sub New(ByVal view As SheetView, ByVal row As Integer, ByVal column As Integer, ByVal x As Integer, ByVal y As Integer,
                       ByVal button As MouseButtons, ByVal columnHeader As Boolean, ByVal rowHeader As Boolean)
            _View = view : _Row = row : _Column = column : _X = x : _Y = y
            _Button = button : _ColumnHeader = columnHeader : _RowHeader = rowHeader
        End Sub
    End Class

    Public Class LeaveCellEventArgs
        Inherits EventArgs

        Public ReadOnly Property View As SheetView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property NewRow As Integer
        Public ReadOnly Property NewColumn As Integer
        ''' <summary>Set to keep the active cell where it is.</summary>
        Public Property Cancel As Boolean

        Public Sub New(ByVal view As SheetView, ByVal row As Integer, ByVal column As Integer, ByVal newRow As Integer, ByVal newColumn As Integer)
            _View = view : _Row = row : _Column = column : _NewRow = newRow : _NewColumn = newColumn
        End Sub
    End Class

    Public Class EnterCellEventArgs
        Inherits EventArgs

        Public ReadOnly Property View As SheetView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Public Sub New(ByVal view As SheetView, ByVal row As Integer, ByVal column As Integer)
            _View = view : _Row = row : _Column = column
        End Sub
    End Class

    ''' <summary>A cell's editor changed its text, or a button or check box in a cell was clicked.</summary>
    Public Class EditorNotifyEventArgs
        Inherits EventArgs

        Public ReadOnly Property View As SheetView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property EditingControl As Control

        Public Sub New(ByVal view As SheetView, ByVal editingControl As Control, ByVal row As Integer, ByVal column As Integer)
            _View = view : _EditingControl = editingControl : _Row = row : _Column = column
        End Sub
    End Class

    ''' <summary>A column's row filter was chosen from its header's filter list.</summary>
    Public Class AutoFilteredColumnEventArgs
        Inherits EventArgs

        Public ReadOnly Property Column As Integer
        Public ReadOnly Property FilterString As String

        Public Sub New(ByVal column As Integer, ByVal filterString As String)
            _Column = column : _FilterString = filterString
        End Sub
    End Class

End Namespace
