' Handles the close and print buttons and the closing event; closing waits for any grid fill to
' finish, stops both timers and sets ExitFlag before the form goes.
Imports System.Data.SqlClient
Imports System.Threading
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports System.Drawing.Printing

Partial Public Class frmQR_ClientwisePosition_DC
    Inherits System.Windows.Forms.Form

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' Pumps messages until GridFillFlag clears, so the form isn't closed mid-fill.
        While GridFillFlag = True
            System.Windows.Forms.Application.DoEvents()
        End While
        Timer1.Stop()
        RefreshTimer.Stop()
        ExitFlag = True
        Me.Close()

    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click

        ' Passes the grid's selected range, from anchor cell to lead cell, to the print options
        ' form through pi.
        With pi
            .ColStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadRow
        End With
        ' A disposed form can't be shown again, so a new instance replaces it.
        If My.Forms.printopts.IsDisposed = True Then
            My.Forms.printopts = New printopts
        End If

        My.Forms.printopts.printingfrm = Me
        My.Forms.printopts.StartPage(Me)

    End Sub
    Private Sub frmQR_ClientwisePosition_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs however the form closes, so the timers stop even without btnClose.
        ExitFlag = True
        Timer1.Stop()
        RefreshTimer.Stop()
        Utility.getFormPosition(Me)

    End Sub


End Class
