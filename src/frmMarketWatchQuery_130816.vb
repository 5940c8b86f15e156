''' <summary>
''' The earlier Market Watch Query (Market View > Market Watch Query OLD), kept under its dated
''' name: the same window as frmMarketWatchQuery, so opening one closes the other.
''' </summary>
Public Class frmMarketWatchQuery_130816
    Inherits frmMarketWatchQuery
End Class
