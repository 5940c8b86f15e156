''' <summary>
''' Offers an upgrade: the upgrade button downloads update files and starts the updater executable,
''' and either button ends the application.
''' </summary>
Public Class MyMsgBox_99
    Public TitleStr As String
    Public MsgStr As String

    Private Sub MyMsgBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpgradeNow.Click
        Try
            ' A False result is reported as a connection problem, and no updater is started.
            If Utility.DownloadUpdateFiles Then
                Process.Start("AppUpdater.exe")
            Else
                MsgBox("Please check your VPN Connection.", MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            ' The error is shown, then appended with time, message and stack trace to a dated log
            ' file whose relative name resolves against the working directory.
            MsgBox("Error : " + ex.Message, MsgBoxStyle.Critical)
            Dim strLogText As String
            Dim fullloc As String
            strLogText = "Date :" + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + vbCrLf
            strLogText += ex.Message.ToString + vbCrLf
            strLogText += ex.StackTrace.ToString + vbCrLf + vbCrLf
            fullloc = "SELDAREXErrLog_" & Date.Now.ToString("yyyyMMdd") & ".txt"
            My.Computer.FileSystem.WriteAllText(fullloc, strLogText, True)
        End Try

        ' Runs after success, failure or exception alike, so the application quits in every case.
        Application.Exit()
    End Sub

    Private Sub btnExitSELDAREX_Click(sender As Object, e As EventArgs) Handles btnExitSELDAREX.Click
        Application.Exit()
    End Sub
End Class
