''' <summary>
''' Profile > System Settings, also opened when the port allocator refuses the connection. One row
''' per entry of DefSet.xml, with its production and test server values; Save writes them and the
''' chosen environment back through Utility.DefaultSettings and reads the file again, as the start
''' does.
''' </summary>
Public Class frmDefaultTagSet

    Enum cMainGrid As Integer
        Category = 0
        Parameter
        ProdServer
        TestServer
        TotCols
    End Enum

    Private DefSettingCls As Utility.DefaultSettings

    Private Sub frmDefaultTagSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim Sett As Utility.Def_Setting

        ' Made here rather than with the form, so it takes PathStr as it is now.
        DefSettingCls = New Utility.DefaultSettings
        DefSettingCls.ReadSettings()

        rbProduction.Checked = (ServerType = eCurrEvnt.PRODUCTION_SERVER)
        rbTest.Checked = Not rbProduction.Checked

        With MainGrid.ActiveSheet
            .ColumnCount = cMainGrid.TotCols
            .RowCount = DefSettingCls.DefDet.Count
            .ColumnHeader.Cells(0, cMainGrid.Category).Text = "Category"
            .ColumnHeader.Cells(0, cMainGrid.Parameter).Text = "Parameter"
            .ColumnHeader.Cells(0, cMainGrid.ProdServer).Text = "Production Server"
            .ColumnHeader.Cells(0, cMainGrid.TestServer).Text = "Test Server"
            .Columns(cMainGrid.Category).Width = 110
            .Columns(cMainGrid.Parameter).Width = 190
            .Columns(cMainGrid.ProdServer).Width = 150
            .Columns(cMainGrid.TestServer).Width = 150
            .Columns(cMainGrid.Category).Locked = True
            .Columns(cMainGrid.Parameter).Locked = True
            ' Row i shows DefDet(i), so Save writes each row back to the entry it came from.
            For i = 0 To DefSettingCls.DefDet.Count - 1
                Sett = CType(DefSettingCls.DefDet(i), Utility.Def_Setting)
                .Cells(i, cMainGrid.Category).Text = Sett.Category
                .Cells(i, cMainGrid.Parameter).Text = Sett.Parameter_Name
                .Cells(i, cMainGrid.ProdServer).Text = Sett.DefVal_ProdServer
                .Cells(i, cMainGrid.TestServer).Text = Sett.DefVal_TestServer
            Next
        End With
        clsCustColor.SetGridSkin(MainGrid)

        btnSave.ForeColor = clsCustColor.Reg_Button_ForeColor
        btnSave.BackColor = clsCustColor.Reg_Button_BackColor
        btnCancel.ForeColor = clsCustColor.Reg_Button_ForeColor
        btnCancel.BackColor = clsCustColor.Reg_Button_BackColor
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim i As Integer
        Dim Sett As Utility.Def_Setting

        With MainGrid.ActiveSheet
            For i = 0 To DefSettingCls.DefDet.Count - 1
                Sett = CType(DefSettingCls.DefDet(i), Utility.Def_Setting)
                Sett.DefVal_ProdServer = .Cells(i, cMainGrid.ProdServer).Text.Trim
                Sett.DefVal_TestServer = .Cells(i, cMainGrid.TestServer).Text.Trim
            Next
        End With
        ' WriteSettings stamps the file's Environment from ServerType.
        ServerType = IIf(rbProduction.Checked, eCurrEvnt.PRODUCTION_SERVER, eCurrEvnt.TEST_SERVER)
        DefSettingCls.WriteSettings()
        Utility.ReadDefTagSetXMLFile()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
