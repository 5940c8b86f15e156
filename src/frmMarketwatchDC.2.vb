' Keeps market-watch state in step with shared application state while the form is active and
' closing. On each activation after the first, the form's column array is copied into the shared
' copy in Init. On closing, the menu item matching the caption is passed to Start's MenuCheck_DC.
' The broadcast fetch timer is then stopped and the route object is removed from the message
' bridge's register.
Partial Public Class frmMarketwatchDC
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub frmMarketwatch_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The first activation only sets the flag. CopyTo writes from index 0, so Init.MWDCColArr
        ' must be at least as long as MyMWDCColArr.
        If ActiveFlag = False Then
            ActiveFlag = True
        Else
            MyMWDCColArr.CopyTo(Init.MWDCColArr, 0)
        End If
    End Sub

    Private Sub frmMarketwatch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim TempMenuItem As ToolStripMenuItem
        Dim TempForm As Form
        Dim Title As String
        Dim i As Integer
        Dim WinText As String
        Dim WinTextLen As Integer
        WinText = Me.Text
        WinTextLen = Len(WinText)

        ' The title drops the first 18 characters of the caption, is trimmed, then loses its last
        ' two characters. For example, remaining text " Gold X1" becomes "Gold X1", then "Gold".
        If WinTextLen > 18 Then
            Title = Trim(Microsoft.VisualBasic.Right(WinText, WinTextLen - 18))

            Title = Trim(Microsoft.VisualBasic.Left(Title, Math.Max(Len(Title) - 2, 0)))
            ' The loop leaves out the last four drop-down items. The cast expects every item
            ' checked here to be a ToolStripMenuItem.
            For i = 0 To Start.ToolStripDropDownButtonDC.DropDownItems.Count - 5
                TempMenuItem = CType(Start.ToolStripDropDownButtonDC.DropDownItems(i), ToolStripMenuItem)
                If TempMenuItem.Text = Trim(Title) Then
                    CallByName(Start, "MenuCheck_DC", CallType.Method, TempMenuItem, Title)
                End If
            Next
        End If

        BCastFetchTimer.Enabled = False
        Init.MITAREN_MsgBridge.BCastRouteRegister.Remove(BCastRouteObj)

    End Sub

End Class
