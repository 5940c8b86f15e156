Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Deletes saved futures market watches (MWConfig.xml) and their items in the Mkt Watch (Futures)
''' tool menu. frmMWDCDel does the same for the delivery market watches. The default market watch
''' and the two the program opens by name ("IIBX Default", and "WELLAFEN Default" that Create
''' starts from) are not listed.
''' </summary>
Public Class frmMWDel

    ''' <summary>
    ''' Column indexes of the selection grid. TotCols is the count, not a column.
    ''' </summary>
    Enum cExpGrid
        SelFlag = 0
        MWName
        TotCols
    End Enum

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmMWDel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call SetColor()
        Call ConfExpGrid()
        With ExpGrid.Sheets(0)
            .Rows.Count = 0
            For Each tmpName As String In GetMWNames()
                .Rows.Count += 1
                .Cells(.Rows.Count - 1, cExpGrid.SelFlag).Value = False
                .Cells(.Rows.Count - 1, cExpGrid.MWName).Text = tmpName
            Next
        End With
    End Sub

    ''' <summary>
    ''' Sets up the two-column selection grid: a tick box, then the market watch name.
    ''' </summary>
    Public Function ConfExpGrid()
        Dim CheckBoxCellType As New CheckBoxCellType

        With ExpGrid.Sheets(0)
            .ColumnCount = cExpGrid.TotCols
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cExpGrid.SelFlag).Text = " "
            .ColumnHeader.Cells(0, cExpGrid.SelFlag).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cExpGrid.SelFlag).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cExpGrid.SelFlag).Width = 30
            .Columns(cExpGrid.SelFlag).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cExpGrid.MWName).Text = "Market Watch Name"
            .ColumnHeader.Cells(0, cExpGrid.MWName).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cExpGrid.MWName).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cExpGrid.MWName).Width = 300
            .Columns(cExpGrid.MWName).VerticalAlignment = CellVerticalAlignment.Center
        End With

        Utility.SetGridRow(ExpGrid, 0)
        With ExpGrid.Sheets(0)
            .Columns(cExpGrid.SelFlag).Locked = False
            .Columns(cExpGrid.SelFlag).CellType = CheckBoxCellType
            .Columns(cExpGrid.MWName).Locked = True
        End With
    End Function

    ''' <summary>
    ''' Names of the saved market watches that may be deleted, in file order.
    ''' </summary>
    Protected Overridable Function GetMWNames() As List(Of String)
        Dim MWObj As New MarketWatchSettings

        GetMWNames = New List(Of String)
        MWObj.ReadSettings()
        For Each tmpMW As MWClass In MWObj.MWDet
            If Not IsFixedMW(tmpMW.Name, tmpMW.IS_DEFAULT) Then GetMWNames.Add(tmpMW.Name)
        Next
    End Function

    Protected Function IsFixedMW(ByVal MWName As String, ByVal IsDefault As String) As Boolean
        Return IsDefault = "Y" Or MWName = "IIBX Default" Or MWName = "WELLAFEN Default"
    End Function

    Protected Overridable Sub DeleteMW(ByVal MWName As String)
        Dim MWObj As New MarketWatchSettings
        Dim tmpMW As New MWClass

        tmpMW.Name = MWName
        MWObj.DeleElement(tmpMW)
    End Sub

    ''' <summary>
    ''' The tool menu that lists the saved market watches ahead of its four fixed items.
    ''' </summary>
    Protected Overridable ReadOnly Property MWMenu() As ToolStripDropDownButton
        Get
            Return Start.ToolStripDropDownButton1
        End Get
    End Property

    ''' <summary>
    ''' Each ticked market watch is removed from the settings file and from the tool menu. An open
    ''' window of it stays open.
    ''' </summary>
    Private Sub btnConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfirm.Click
        Dim i, j As Integer
        Dim tmpName As String

        With ExpGrid.Sheets(0)
            For i = .Rows.Count - 1 To 0 Step -1
                If CBool(.Cells(i, cExpGrid.SelFlag).Value) Then
                    tmpName = .Cells(i, cExpGrid.MWName).Text
                    DeleteMW(tmpName)
                    ' The last four items (separator, Close All, Create, Delete) are never names.
                    For j = MWMenu.DropDownItems.Count - 5 To 0 Step -1
                        If MWMenu.DropDownItems(j).Text = tmpName Then MWMenu.DropDownItems.RemoveAt(j)
                    Next
                    .Rows.Remove(i, 1)
                End If
            Next
        End With
        Me.Close()
    End Sub

    Public Function SetColor() As Boolean
        Panel2.ForeColor = clsCustColor.Label_ForeColor
        Panel2.BackColor = clsCustColor.Label_BackColor

        lblExpDet.ForeColor = clsCustColor.Label_ForeColor
        lblExpDet.BackColor = clsCustColor.Label_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnConfirm.ForeColor = clsCustColor.ActionButton_ForeColor
        btnConfirm.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(ExpGrid)
        Return True
    End Function
End Class
