''' <summary>
''' Print options for the grid (MainGrid) of the window that opened it. The caller fills
''' Module1.pi with the selected range and the page header, sets printingfrm and calls StartPage.
''' The grid is printed, or shown in a print preview, through its own PrintInfo.
''' </summary>
Public Class printopts

    ''' <summary>
    ''' The window whose MainGrid is printed.
    ''' </summary>
    Public printingfrm As Form

    Public Sub StartPage(ByVal frm As Form)
        printingfrm = frm
        lblPrintDet.Text = "You have chosen to print " & frm.Text & "......."
        ' Kept above the main window (or the calling window when it has none) while open.
        If Not Me.Visible Then Me.Show(If(frm.MdiParent, frm))
        Me.Activate()
    End Sub

    Private Sub printopts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call SetColor()
    End Sub

    ''' <summary>
    ''' Hands the header, the range (all rows and columns, or the selection in pi) and the
    ''' orientation to the grid's PrintInfo and prints the active sheet.
    ''' </summary>
    Private Sub PrintGrid(ByVal PreviewFlag As Boolean)
        Dim tmpGrid As FarPoint.Win.Spread.FpSpread = printingfrm.Controls.Find("MainGrid", True)(0)
        Dim tmpPrintInfo As New FarPoint.Win.Spread.PrintInfo

        With tmpPrintInfo
            .Header = pi.Header
            If rbSelection.Checked Then
                .ColStart = pi.ColStart
                .ColEnd = pi.ColEnd
                .RowStart = pi.RowStart
                .RowEnd = pi.RowEnd
            End If
            If rbLandscape.Checked Then
                .Orientation = FarPoint.Win.Spread.PrintOrientation.Landscape
            Else
                .Orientation = FarPoint.Win.Spread.PrintOrientation.Portrait
            End If
            .Preview = PreviewFlag
        End With

        tmpGrid.ActiveSheet.PrintInfo = tmpPrintInfo
        tmpGrid.SafePrint(tmpGrid, tmpGrid.ActiveSheetIndex)
    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        PrintGrid(True)
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            PrintGrid(False)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical)
        End Try
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Public Function SetColor() As Boolean

        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        lblPrintDet.ForeColor = clsCustColor.Label_Heading_ForeColor
        Panel1.BackColor = clsCustColor.RegularPanel_BackColor
        Me.Panel3.BackColor = clsCustColor.ActionBar_BackColor

        gbRange.ForeColor = clsCustColor.GroupBox_ForeColor
        gbOrientation.ForeColor = clsCustColor.GroupBox_ForeColor
        rbAll.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor
        rbSelection.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor
        rbPortrait.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor
        rbLandscape.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor

        Me.btnPreview.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnPreview.BackColor = clsCustColor.ActionButton_BackColor
        Me.btnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnPrint.BackColor = clsCustColor.ActionButton_BackColor
        Me.btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        Return True
    End Function

End Class
