Imports CMOTlib
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.Math
Imports System.Data.OleDb
Imports FarPoint.Win.Spread.Model
Imports System.Drawing.Printing

Partial Public Class frmMarketwatch
    Inherits System.Windows.Forms.Form

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub frmMarketwatch_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' The first activation only sets the flag. Every later one copies this window's column
        ' setup into the shared Init.MWColArr from index 0, so that array must be at least as
        ' long.
        If (ActiveFlag = False) Then
            ActiveFlag = True
        Else
            MyMWColArr.CopyTo(Init.MWColArr, 0)
        End If

    End Sub
    Private Sub frmMarketwatch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Reset the check state of the MenuItems related to the Form in the Menu.
        Dim i As Int32
        Dim mnuItemObj As ToolStripMenuItem
        Dim WinText As String = Me.Text
        Dim Ticker As String
        Dim NewStr As String

        ' The ticker sits after a 14-character title prefix. For a 24-character title, the last 10
        ' characters are trimmed, then the final 2 are dropped. A trimmed remainder under 2
        ' characters leaves an empty ticker, since Left rejects a negative length.
        If Len(WinText) > 14 Then

            NewStr = Trim(Microsoft.VisualBasic.Right(WinText, Len(WinText) - 14))
            Ticker = Trim(Microsoft.VisualBasic.Left(NewStr, Math.Max(Len(NewStr) - 2, 0)))

            ' The last four drop-down items are never compared, and every item scanned must be a
            ' ToolStripMenuItem for the assignment below to succeed.
            For i = 0 To (Start.ToolStripDropDownButton1.DropDownItems.Count - 5)

                mnuItemObj = Start.ToolStripDropDownButton1.DropDownItems(i)
                If mnuItemObj.Text = Trim(Ticker) Then
                    ' MenuCheck is resolved by name at run time, so renaming it on Start fails
                    ' only when a window closes.
                    Call CallByName(Start, "MenuCheck", vbMethod, mnuItemObj, Ticker)
                End If

            Next i
        End If


        ' Stopping the timer and removing this route from the register ends broadcast delivery to
        ' the closing window.
        BCastFetchTimer.Enabled = False
        Init.NIML_MsgBridge.BCastRouteRegister.Remove(BCastRouteObj) 'cleanup

    End Sub

End Class
