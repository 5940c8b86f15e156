' Stand-in for the FarPoint Spread key maps: an InputMap binds a Keystroke to one of the grid's
' SpreadActions; the grid looks a key up in the map of its state before acting on it.

Namespace FarPoint.Win.Spread

    ''' <summary>A key with its modifier keys (Keys.Tab, Keys.None), or a typed character.</summary>
    Public Class Keystroke
        Private ReadOnly _keyCode As Keys
        Private ReadOnly _modifiers As Keys

        Public Sub New(ByVal keyCode As Keys, ByVal modifiers As Keys)
            _keyCode = keyCode And Keys.KeyCode
            _modifiers = (modifiers Or keyCode) And Keys.Modifiers
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim k As Keystroke = TryCast(obj, Keystroke)
            Return k IsNot Nothing AndAlso k._keyCode = _keyCode AndAlso k._modifiers = _modifiers
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return CInt(_keyCode) Xor (CInt(_modifiers) >> 8)
        End Function
    End Class

    ''' <summary>The actions a key can be bound to. None makes the grid ignore the key.</summary>
    Public NotInheritable Class SpreadActions
        Public Shared ReadOnly None As Object = "None"
        Friend Shared ReadOnly MoveToNextRow As Object = "MoveToNextRow"
        Friend Shared ReadOnly MoveToPreviousRow As Object = "MoveToPreviousRow"
        Friend Shared ReadOnly MoveToNextColumn As Object = "MoveToNextColumn"
        Friend Shared ReadOnly MoveToPreviousColumn As Object = "MoveToPreviousColumn"
        Friend Shared ReadOnly MoveToNextPageOfRows As Object = "MoveToNextPageOfRows"
        Friend Shared ReadOnly MoveToPreviousPageOfRows As Object = "MoveToPreviousPageOfRows"
        Friend Shared ReadOnly MoveToFirstColumn As Object = "MoveToFirstColumn"
        Friend Shared ReadOnly MoveToLastColumn As Object = "MoveToLastColumn"
        Friend Shared ReadOnly MoveToFirstCell As Object = "MoveToFirstCell"
        Friend Shared ReadOnly MoveToLastCell As Object = "MoveToLastCell"
        Friend Shared ReadOnly MoveToNextColumnWrap As Object = "MoveToNextColumnWrap"
        Friend Shared ReadOnly MoveToPreviousColumnWrap As Object = "MoveToPreviousColumnWrap"
        Friend Shared ReadOnly StopEditing As Object = "StopEditing"
        Friend Shared ReadOnly CancelEditing As Object = "CancelEditing"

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

        ''' <summary>The action bound to a key, or Nothing when the key is not in the map.</summary>
        Friend Function [Get](ByVal key As Keystroke) As Object
            Dim a As Object = Nothing
            If _map.TryGetValue(key, a) Then Return a
            If _parent IsNot Nothing Then Return _parent.Get(key)
            Return Nothing
        End Function

        ''' <summary>The keys the grid acts on by itself.</summary>
        Friend Shared Function CreateDefault() As InputMap
            ' This stub binds only navigation and edit-ending keys, while the grid's default maps
            ' in the library also bind other keys, such as copying to the clipboard.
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
