''' <summary>
''' Help > Keyboard Shortcuts: the main menu's shortcut keys, read from the menu as it stands for
''' the session (items hidden for the dealer type are left out), then the keys the other windows'
''' KeyDown handlers act on.
''' </summary>
Public Class frmShortcuts

    ''' <summary>
    ''' Members count up from Window = 0, so Chord is 1, Action is 2 and TotCols is 3, the number of
    ''' columns Load gives the sheet.
    ''' </summary>
    Enum cMainGrid As Integer
        Window = 0
        Chord
        Action
        TotCols
    End Enum

    ''' <summary>
    ''' Each inner array must hold exactly three strings (window, keys, action), because Load reads
    ''' indexes 0 to 2 of each row. Load adds these rows in array order, after the menu rows.
    ''' </summary>
    Private WindowKeyArr(,) As String = { _
        {"Market Watch", "F1 or +", "Buy order for the selected contract"}, _
        {"Market Watch", "F2 or -", "Sell order for the selected contract"}, _
        {"Market Watch", "F5", "Best buy and sell of the selected contract"}, _
        {"Market Watch", "Delete", "Hide the selected row"}, _
        {"Spread Best Buy/Sell", "F1 or +", "Buy spread order"}, _
        {"Spread Best Buy/Sell", "F2 or -", "Sell spread order"}, _
        {"Order entry", "Enter", "Submit the order (Enter once or twice, as the order submit key is set)"}, _
        {"Order entry", "Alt+L", "Submit the order"}, _
        {"Spread / Delivery Order Book (Pending)", "Shift+F1 or Delete", "Remove the selected order"}, _
        {"Spread / Delivery Order Book (Pending)", "Shift+F2", "Change the selected order"}, _
        {"Spread / Delivery Order Book (Pending)", "Shift+F3", "Remove all orders"}, _
        {"Grid windows", "Ctrl+F", "Find in the grid"}, _
        {"Query, book and order windows", "Esc", "Close the window"}}

    Private Sub frmShortcuts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        With MainGrid.ActiveSheet
            ' RowCount is reset to 0 so that AddRow starts appending at the first row.
            .ColumnCount = cMainGrid.TotCols
            .RowCount = 0
            .ColumnHeader.Cells(0, cMainGrid.Window).Text = "Window"
            .ColumnHeader.Cells(0, cMainGrid.Chord).Text = "Keys"
            .ColumnHeader.Cells(0, cMainGrid.Action).Text = "Action"
            .Columns(cMainGrid.Window).Width = 170
            .Columns(cMainGrid.Chord).Width = 110
            .Columns(cMainGrid.Action).Width = 280
        End With
        AddMenuKeys(Start.MenuStrip1.Items)
        ' GetLength(0) is the number of rows (13 here), not the number of strings in the array.
        For i = 0 To WindowKeyArr.GetLength(0) - 1
            AddRow(WindowKeyArr(i, 0), WindowKeyArr(i, 1), WindowKeyArr(i, 2))
        Next
        clsCustColor.SetGridSkin(MainGrid)
    End Sub

    ''' <summary>
    ''' Walks the menu tree depth-first, so each submenu's keys follow their parent's row. An item
    ''' that is not a ToolStripMenuItem, or is not Available, is skipped together with everything
    ''' under it.
    ''' </summary>
    Private Sub AddMenuKeys(ByVal Items As ToolStripItemCollection)
        For Each mnu As ToolStripItem In Items
            If TypeOf mnu Is ToolStripMenuItem And mnu.Available Then
                With CType(mnu, ToolStripMenuItem)
                    If .ShortcutKeys <> Keys.None Then
                        ' KeysConverter turns the Keys flags into text such as "Ctrl+S". Removing
                        ' "&" drops the access-key marker, so "&Save" shows as "Save".
                        AddRow("Main window", New KeysConverter().ConvertToString(.ShortcutKeys), .Text.Replace("&", ""))
                    End If
                    AddMenuKeys(.DropDownItems)
                End With
            End If
        Next
    End Sub

    Private Sub AddRow(ByVal WindowStr As String, ByVal KeyStr As String, ByVal ActionStr As String)
        With MainGrid.ActiveSheet
            ' Grows the sheet by one row and then writes into that new last row, index RowCount -
            ' 1.
            .RowCount = .RowCount + 1
            .Cells(.RowCount - 1, cMainGrid.Window).Text = WindowStr
            .Cells(.RowCount - 1, cMainGrid.Chord).Text = KeyStr
            .Cells(.RowCount - 1, cMainGrid.Action).Text = ActionStr
        End With
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click
        Me.Close()
    End Sub

End Class
