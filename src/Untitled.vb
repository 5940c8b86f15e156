''' <summary>
''' Shown modally when Ctrl+Alt+Shift+M is pressed twice on the main window; its caller sets
''' nothing on it.
''' </summary>
Public Class Untitled

End Class
