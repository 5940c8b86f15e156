Namespace My
    ' The program's start: My.Application runs Start as its main window.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SELDAREX.Start
        End Sub
    End Class
End Namespace
