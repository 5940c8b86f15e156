Option Strict Off
Option Explicit On

Public Class frmImportantLinks
    Private Sub frmImportantLinks_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Prefixes the scheme, so Init.gURL must hold an address without one.
        wbImportantLink.Navigate("http://" & Init.gURL)
    End Sub
End Class
