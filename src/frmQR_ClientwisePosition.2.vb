' Shuts the form down in a set order and passes a selected grid range to the print options form.
' Both close paths stop the two timers and set ExitFlag, and the FormClosing path also removes
' UMSRouteObj from the route register.
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Excel
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports System.Drawing.Printing

Partial Public Class frmQR_ClientwisePosition
    Inherits System.Windows.Forms.Form

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Pumps messages until GridFillFlag clears, so the form does not close while a grid fill
        ' is still running.
        While GridFillFlag
            System.Windows.Forms.Application.DoEvents()
        End While
        Timer1.Stop()
        RefreshTimer.Stop()
        ExitFlag = True
        Me.Close()
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        ' The anchor and lead of the active sheet's selection become the print range held in pi.
        With pi
            .ColStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadRow
        End With


        ' A disposed default instance cannot be shown again, so a new one replaces it.
        If My.Forms.printopts.IsDisposed Then
            My.Forms.printopts = New printopts
        End If
        My.Forms.printopts.printingfrm = Me
        My.Forms.printopts.StartPage(Me)
    End Sub

    Private Sub frmQR_ClientwisePosition_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        Timer1.Stop()
        RefreshTimer.Stop()
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)

        Utility.getFormPosition(Me)
    End Sub
End Class
