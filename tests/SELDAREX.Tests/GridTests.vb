''' <summary>
''' What the windows rely on from their grids: a DataTable bound to a window's grid, a window's
''' cell type formatting its values, and a click in a check box cell reaching the window's handler.
''' </summary>
Public Class GridTests

    Private Shared Function ColumnNames(ParamArray names As String()) As DataTable
        Dim t As New DataTable
        t.Columns.Add(" ")
        t.Columns.Add("ColName")
        For Each n As String In names
            t.Rows.Add(Nothing, n)
        Next
        Return t
    End Function

    <Fact>
    Public Sub ExportKeepsOnlyTheTickedColumnsOfTheBoundTable()
        Using f As New frmColumnSel, target As New FarPoint.Win.Spread.FpSpread
            f.ExpGrid.Sheets(0).DataSource = ColumnNames("Occasion", "ODate", "Day")
            f.ConfExpGrid()
            f.ExpGrid.Sheets(0).Cells(0, 0).Value = True
            f.ExpGrid.Sheets(0).Cells(1, 0).Value = False
            f.ExpGrid.Sheets(0).Cells(2, 0).Value = True
            Dim data As New DataTable
            data.Columns.Add("Occasion")
            data.Columns.Add("ODate", GetType(DateTime))
            data.Columns.Add("Day")
            data.Rows.Add("Diwali", #11/1/2024#, "Friday")
            target.Sheets.Add(New FarPoint.Win.Spread.SheetView)
            target.Sheets(0).DataSource = data

            f.ExportGrid(target)

            Assert.Equal({"Occasion", "Day"}, target.Sheets(0).Columns.Select(Function(c) c.DataField).ToArray)
            Assert.Equal("Friday", target.Sheets(0).GetText(0, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ExchangeCalendarShowsItsDatesInItsOwnFormat()
        Using f As New frmQR_ExchCalendar
            Dim t As New DataTable
            t.Columns.Add("Occasion")
            t.Columns.Add("ODate", GetType(DateTime))
            t.Columns.Add("Day")
            t.Columns.Add("MarketOpen")
            f.MainGrid.Sheets(0).DataSource = t
            f.ConfMainGrid()

            ' A row that arrives after the grid is set up shows through the binding.
            t.Rows.Add("Diwali", #11/1/2024#, "Friday", "No")

            Assert.Equal(1, f.MainGrid.Sheets(0).RowCount)
            Assert.Equal("01 Nov, 2024", f.MainGrid.Sheets(0).GetText(0, 1))
            Assert.Equal("Occasion Date", f.MainGrid.Sheets(0).ColumnHeader.Cells(0, 1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClearingTheSelectAllBoxClearsEveryColumn()
        Using f As New frmExport
            f.ExpGrid.Sheets(0).DataSource = ColumnNames("Occasion", "ODate", "Day")
            f.Show()
            Application.DoEvents()
            For i As Integer = 1 To 3
                f.ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next

            ' A click in the select-all row's box, the frozen first row under the hidden header.
            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(f.ExpGrid, {New MouseEventArgs(MouseButtons.Left, 1, 15, 15, 0)})

            Assert.False(CBool(f.ExpGrid.Sheets(0).Cells(0, 0).Value))
            For i As Integer = 1 To 3
                Assert.False(CBool(f.ExpGrid.Sheets(0).Cells(i, 0).Value))
            Next
        End Using
    End Sub

End Class
