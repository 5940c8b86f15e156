''' <summary>
''' Displays MsgStr under the title TitleStr and closes itself after a reading time based on word
''' count, or sooner when OK is clicked.
''' </summary>
Public Class MyMsgBox
    Public TitleStr As String
    Public MsgStr As String

    Private Sub MyMsgBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        lblText.Text = MsgStr.Trim
        Me.Text = TitleStr

        Dim arrOfStrings As String() = MsgStr.Split(" "c)
        Dim nWordCount As Integer = 0
        For ii As Integer = 0 To arrOfStrings.Length - 1
            ' Tokens of one character or less are not counted, including the empty ones left by
            ' repeated spaces.
            If arrOfStrings(ii).Trim.Length > 1 Then
                nWordCount = nWordCount + 1
            End If
        Next
        ' Five words give 2000 + 2000 = 4000 ms, while zero or one word fall below the 2500 ms
        ' floor.
        Dim nTimeInSec As Integer = CInt((nWordCount / 2.5) * 1000)
        nTimeInSec = nTimeInSec + 2000
        Timer1.Interval = CInt(IIf(nTimeInSec < 2500, 2500, nTimeInSec))
        Timer1.Start()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Timer1.Stop()
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        Me.Close()
    End Sub
End Class
