' Stand-in for the FarPoint Spread key maps: an InputMap binds a Keystroke to one of the grid's
' SpreadActions; the grid looks a key up in the map of its state before acting on it.

Namespace FarPoint.Win.Spread

    ''' <summary>A key with its modifier keys (Keys.Tab, Keys.None), or a typed character.</summary>
    Public Class Keystroke
        Public ReadOnly Property KeyCode As Keys
        Public ReadOnly Property Modifiers As Keys
        Public ReadOnly Property OnKeyRelease As Boolean

        Public Sub New(ByVal keyCode As Keys, ByVal modifiers As Keys)
            Me.New(keyCode, modifiers, False)
        End Sub

        Public Sub New(ByVal keyCode As Keys, ByVal modifiers As Keys, ByVal onKeyRelease As Boolean)
            _KeyCode = keyCode And Keys.KeyCode
            _Modifiers = (modifiers Or keyCode) And Keys.Modifiers
            _OnKeyRelease = onKeyRelease
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim k As Keystroke = TryCast(obj, Keystroke)
            Return k IsNot Nothing AndAlso k.KeyCode = KeyCode AndAlso k.Modifiers = Modifiers AndAlso k.OnKeyRelease = OnKeyRelease
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return CInt(KeyCode) Xor (CInt(Modifiers) >> 8) Xor If(OnKeyRelease, &H40000000, 0)
        End Function
    End Class

    ''' <summary>The actions a key can be bound to. None makes the grid ignore the key.</summary>
    Public NotInheritable Class SpreadActions
        Public Shared ReadOnly None As Object = "None"
        Public Shared ReadOnly MoveToNextRow As Object = "MoveToNextRow"
        Public Shared ReadOnly MoveToPreviousRow As Object = "MoveToPreviousRow"
        Public Shared ReadOnly MoveToNextColumn As Object = "MoveToNextColumn"
        Public Shared ReadOnly MoveToPreviousColumn As Object = "MoveToPreviousColumn"
        Public Shared ReadOnly MoveToNextPageOfRows As Object = "MoveToNextPageOfRows"
        Public Shared ReadOnly MoveToPreviousPageOfRows As Object = "MoveToPreviousPageOfRows"
        Public Shared ReadOnly MoveToFirstColumn As Object = "MoveToFirstColumn"
        Public Shared ReadOnly MoveToLastColumn As Object = "MoveToLastColumn"
        Public Shared ReadOnly MoveToFirstCell As Object = "MoveToFirstCell"
        Public Shared ReadOnly MoveToLastCell As Object = "MoveToLastCell"
        Public Shared ReadOnly MoveToNextColumnWrap As Object = "MoveToNextColumnWrap"
        Public Shared ReadOnly MoveToPreviousColumnWrap As Object = "MoveToPreviousColumnWrap"
        Public Shared ReadOnly StopEditing As Object = "StopEditing"
        Public Shared ReadOnly CancelEditing As Object = "CancelEditing"

        Private Sub New()
        End Sub
    End Class

    Public Class InputMap
        Private ReadOnly _map As New Dictionary(Of Keystroke, Object)
        Private ReadOnly _parent As InputMap

        Public Sub New()
        End Sub

        Friend Sub New(ByVal parent As InputMap)
            _parent = parent
        End Sub

        Public Sub Put(ByVal key As Keystroke, ByVal action As Object)
            _map(key) = action
        End Sub

        Public Sub Remove(ByVal key As Keystroke)
            _map.Remove(key)
        End Sub

        ''' <summary>The action bound to a key, or Nothing when the key is not in the map.</summary>
        Public Function [Get](ByVal key As Keystroke) As Object
            Dim a As Object = Nothing
            If _map.TryGetValue(key, a) Then Return a
            If _parent IsNot Nothing Then Return _parent.Get(key)
            Return Nothing
        End Function

        ''' <summary>The keys the grid acts on by itself.</summary>
        Friend Shared Function CreateDefault() As InputMap
            Dim m As New InputMap
            Dim n As Keys = Keys.None
            m.Put(New Keystroke(Keys.Down, n), SpreadActions.MoveToNextRow)
            m.Put(New Keystroke(Keys.Up, n), SpreadActions.MoveToPreviousRow)
            m.Put(New Keystroke(Keys.Right, n), SpreadActions.MoveToNextColumn)
            m.Put(New Keystroke(Keys.Left, n), SpreadActions.MoveToPreviousColumn)
            m.Put(New Keystroke(Keys.PageDown, n), SpreadActions.MoveToNextPageOfRows)
            m.Put(New Keystroke(Keys.PageUp, n), SpreadActions.MoveToPreviousPageOfRows)
            m.Put(New Keystroke(Keys.Home, n), SpreadActions.MoveToFirstColumn)
            m.Put(New Keystroke(Keys.End, n), SpreadActions.MoveToLastColumn)
            m.Put(New Keystroke(Keys.Home, Keys.Control), SpreadActions.MoveToFirstCell)
            m.Put(New Keystroke(Keys.End, Keys.Control), SpreadActions.MoveToLastCell)
            m.Put(New Keystroke(Keys.Tab, n), SpreadActions.MoveToNextColumnWrap)
            m.Put(New Keystroke(Keys.Tab, Keys.Shift), SpreadActions.MoveToPreviousColumnWrap)
            m.Put(New Keystroke(Keys.Enter, n), SpreadActions.MoveToNextRow)
            Return m
        End Function

        ''' <summary>The keys while a cell is being edited.</summary>
        Friend Shared Function CreateEditing() As InputMap
            Dim m As New InputMap
            Dim n As Keys = Keys.None
            m.Put(New Keystroke(Keys.Enter, n), SpreadActions.StopEditing)
            m.Put(New Keystroke(Keys.Escape, n), SpreadActions.CancelEditing)
            m.Put(New Keystroke(Keys.Tab, n), SpreadActions.MoveToNextColumnWrap)
            m.Put(New Keystroke(Keys.Tab, Keys.Shift), SpreadActions.MoveToPreviousColumnWrap)
            m.Put(New Keystroke(Keys.Up, n), SpreadActions.MoveToPreviousRow)
            m.Put(New Keystroke(Keys.Down, n), SpreadActions.MoveToNextRow)
            Return m
        End Function
    End Class

End Namespace
