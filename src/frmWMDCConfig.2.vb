Imports FarPoint.Win.Spread
Partial Public Class frmWMDCConfig
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

#End Region
End Class
